' Maps each row of a joined stock query onto a record of 81 change-tracked fields, with one row
' per stock item and price unit. __SQL_Select_All supplies the select text and __SQL_Count_All
' counts the rows it returns. _FromSQLReader loads a reader row straight into the backing fields,
' and _FromDictionary restores them from the name/value map that _ToDictionary produces. The same
' lower-case names link _Fields, both loaders, _ToDictionary and the query aliases, so a column
' that is added or renamed has to change in every one of them. The property setters call
' PropertyHasChanged, but only when the new value differs from the stored one. The loaders never
' call it.
Imports melredor.Framework
Imports System.Xml.Linq
Imports System.Runtime.Serialization
Imports ServiceStack.Text
Imports melredor.Utils.DBExtensions


Namespace Queries
Partial Public Class stock_lookup_main
  Inherits DDBaseGeneric(Of stock_lookup_main)

  ''' <summary>
  ''' Load routines write these fields directly, so loading never raises PropertyHasChanged; only
  ''' the property setters do. Decimal and Boolean fields cannot hold a null, so nulls load as 0 or
  ''' False. Only the strings and the Integer? and DateTime? fields keep a null as no value.
  ''' </summary>
  Private _stcode As String
  ''' <summary>
  ''' The loaders match columns by name, not by position, so this field order carries no meaning to
  ''' the code. It still follows the select list, _Fields and _ToDictionary one for one, which makes
  ''' a missing or extra entry easy to spot when the lists are compared.
  ''' </summary>
  Private _description1 As String
  Private _barcode As String
  Private _stockgroup As String
  Private _stockno As Integer?
  ''' <summary>
  ''' The price fields belong to the unit row named by priceno, not to the stock item as a whole.
  ''' Two rows of the same item can therefore hold different figures in these fields.
  ''' </summary>
  Private _pr10_inc As Decimal
  Private _pr10_exc As Decimal
  Private _unit_name As String
  ''' <summary>
  ''' 0 here covers three cases: a stored zero, a null column, and an item that has no unit row at
  ''' all. In the last case the LEFT JOIN leaves every unit column null.
  ''' </summary>
  Private _unit_quantity As Decimal
  ''' <summary>
  ''' Holds no value only on the single row that an item without any STOCK_UNIT_PRICE entry
  ''' receives, or when the column itself is null.
  ''' </summary>
  Private _priceno As Integer?
  Private _onorder As Decimal
  Private _reorderlevel As Decimal
  Private _stockmargin As Decimal
  Private _supplierstno As String
  Private _supplierno As Integer?
  Private _crcode As String
  Private _supplier_nametrading As String
  ''' <summary>
  ''' Item-level flags such as this one repeat the same value on every unit row of the item.
  ''' </summary>
  Private _isactive As Boolean
  Private _pr1_inc As Decimal
  Private _pr2_inc As Decimal
  Private _pr3_inc As Decimal
  Private _pr4_inc As Decimal
  Private _pr5_inc As Decimal
  Private _pr6_inc As Decimal
  Private _pr7_inc As Decimal
  Private _pr8_inc As Decimal
  Private _pr9_inc As Decimal
  Private _pr1_exc As Decimal
  Private _pr2_exc As Decimal
  Private _pr3_exc As Decimal
  Private _pr4_exc As Decimal
  Private _pr5_exc As Decimal
  Private _pr6_exc As Decimal
  Private _pr7_exc As Decimal
  Private _pr8_exc As Decimal
  Private _pr9_exc As Decimal
  Private _stockgroupno As Integer?
  Private _haspic As Boolean
  Private _is_web As Boolean
  ''' <summary>
  ''' This field is the same on every unit row of an item, because its subquery is correlated only
  ''' on STOCKNO and not on the price unit.
  ''' </summary>
  Private _min_eta As DateTime?
  Private _description2 As String
  Private _available_plus_onorder As Decimal
  Private _onorder_reserved As Decimal
  Private _reserved_total As Decimal
  Private _pricelist1 As Boolean
  Private _pricelist2 As Boolean
  Private _pricelist3 As Boolean
  Private _pricelist4 As Boolean
  Private _pricelist5 As Boolean
  Private _pricelist6 As Boolean
  Private _customlist1_description As String
  Private _customlist2_description As String
  Private _customlist3_description As String
  Private _customlist4_description As String
  Private _status As String
  ''' <summary>
  ''' Each global_ field is loaded from the same STMASTER column or expression as its unprefixed
  ''' partner, so the two are equal right after a load. Setters change only the copy they belong to.
  ''' </summary>
  Private _global_instock As Decimal
  Private _instock As Decimal
  Private _global_stock_available As Decimal
  Private _stock_available As Decimal
  Private _global_stock_reserved As Decimal
  Private _stock_reserved As Decimal
  Private _is_mainunit As Boolean
  Private _global_stock_shortage As Decimal
  Private _stock_shortage As Decimal
  Private _global_confirmed_demand As Decimal
  Private _confirmed_demand As Decimal
  Private _global_stock_unreserved As Decimal
  Private _stock_unreserved As Decimal
  Private _supplier_stock_onhand As Decimal
  ''' <summary>
  ''' Special-price dates come from the unit row, so each price unit of an item can carry its own
  ''' special period.
  ''' </summary>
  Private _special_begin As DateTime?
  Private _special_end As DateTime?
  Private _special_exc As Decimal
  Private _special_inc As Decimal
  Private _special_while_stocklasts As Boolean
  Private _special_active As Boolean
  Private _bom As Boolean
  Private _buy_unit_name As String
  Private _buy_unit_quantity As Decimal
  ''' <summary>
  ''' Both buy_unit_onhand fields arrive as the literal 0 from the query. Any other figure comes
  ''' from a setter or from a dictionary load.
  ''' </summary>
  Private _buy_unit_onhand_global As Decimal
  Private _buy_unit_onhand_warehouse As Decimal
  Private _show_on_invoicestocklookup As Boolean

  ''' <summary>
  ''' Fixed text returned as is. IgnoreDataMember keeps this and the other double-underscore members
  ''' out of data-contract serialization, unlike the DataMember properties.
  ''' </summary>
  <IgnoreDataMember()>
  Public ReadOnly Property __qhash As String
    Get
      Return "b1cff48328fc744e7ad57480418bc0b3cd56552c"
    End Get
  End Property


  ''' <summary>
  ''' Nothing, because the record comes from a joined query and there is no single table to name.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __table As String
    Get
      Return Nothing
    End Get
  End Property


  ''' <summary>
  ''' No primary key. The getter always returns Nothing and the setter discards whatever it is
  ''' given, so assigning a key has no effect.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides Property __primarykey As Object
    Get
      Return Nothing
    End Get
    Set(value As Object)

    End Set
  End Property

  ''' <summary>
  ''' An empty name, matching the absence of a key column.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Same pattern for every String property. Equals compares ordinally and case-sensitively, so
  ''' "ab" replaced by "AB" counts as a change. Nothing replaced by "", or "" by Nothing, also
  ''' counts. The field is written and PropertyHasChanged raised only when the value differs, so
  ''' setting the same value twice raises it once.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stcode As String
    Get
      Return _stcode
    End Get
    Set(value As String)
      ' The Nothing case is split out because value.Equals would throw NullReferenceException on a
      ' Nothing value. Calling Equals on value, never on the field, lets a Nothing field compare
      ' without failing.
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _stcode IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_stcode) Then
        changed = True
      End If
      If changed Then
        ' The field is written before PropertyHasChanged is called, so anything reacting to the
        ' notification reads the new value. Swapping these two lines would expose the old value
        ' instead.
        _stcode = value
        ' The property name is passed as a literal string. Renaming the property without changing
        ' this text would report a name that no longer exists. The same holds in every setter
        ' below.
        PropertyHasChanged("stcode")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Comes from STMASTER.DESCRIPTION1, so every unit row of an item carries the same text, and
  ''' changing it on one row leaves the other rows of that item unchanged.
  ''' </summary>
  <DataMember()>
  Public Overridable Property description1 As String
    Get
      Return _description1
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _description1 IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_description1) Then
        changed = True
      End If
      If changed Then
        _description1 = value
        PropertyHasChanged("description1")
      End If
    End Set
  End Property

  ''' <summary>
  ''' STMASTER.BARCODE is an item-level column. The query reads no barcode per price unit, so all
  ''' unit rows of an item show the same one.
  ''' </summary>
  <DataMember()>
  Public Overridable Property barcode As String
    Get
      Return _barcode
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _barcode IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_barcode) Then
        changed = True
      End If
      If changed Then
        _barcode = value
        PropertyHasChanged("barcode")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Display text of the joined group. It is Nothing when the item's group number has no STGROUPS
  ''' row.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stockgroup As String
    Get
      Return _stockgroup
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _stockgroup IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_stockgroup) Then
        changed = True
      End If
      If changed Then
        _stockgroup = value
        PropertyHasChanged("stockgroup")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Same pattern for every Integer? and DateTime? property. Nothing over Nothing is no change.
  ''' Equals checks both HasValue and the value, so 5 over Nothing, or Nothing over 5, is a change.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stockno As Integer?
    Get
      Return _stockno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      ' HasValue is tested first so that a value without a number never reaches Equals. When the
      ' value has a number and the field has none, Equals returns False, which counts as a change.
      If Not value.HasValue Then
        If _stockno.HasValue Then changed = True
      ElseIf Not value.Equals(_stockno) Then
        changed = True
      End If
      If changed Then
        _stockno = value
        PropertyHasChanged("stockno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' &lt;&gt; compares Decimals numerically, so setting 1.00 over 1.0 is not a change and the
  ''' stored value keeps its old scale. Only a different amount raises PropertyHasChanged. The same
  ''' holds for every Decimal property.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pr10_inc As Decimal
    Get
      Return _pr10_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr10_inc <> value Then changed = True
      If changed Then
        _pr10_inc = value
        PropertyHasChanged("pr10_inc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Each _inc price has an _exc partner at the same level, for example pr10_inc and pr10_exc. The
  ''' two setters are independent, so changing one never touches the other.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pr10_exc As Decimal
    Get
      Return _pr10_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr10_exc <> value Then changed = True
      If changed Then
        _pr10_exc = value
        PropertyHasChanged("pr10_exc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Names this row's price unit and comes from STOCK_UNIT_PRICE. It is Nothing on the single row
  ''' of an item that has no units.
  ''' </summary>
  <DataMember()>
  Public Overridable Property unit_name As String
    Get
      Return _unit_name
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _unit_name IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_unit_name) Then
        changed = True
      End If
      If changed Then
        _unit_name = value
        PropertyHasChanged("unit_name")
      End If
    End Set
  End Property

  ''' <summary>
  ''' TransferFromWarehouseLevel divides by this, reading zero as 1, and CalcBuyingUnit multiplies
  ''' by it. Changing it here recomputes neither, so the stock figures keep the unit they were
  ''' converted with.
  ''' </summary>
  <DataMember()>
  Public Overridable Property unit_quantity As Decimal
    Get
      Return _unit_quantity
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _unit_quantity <> value Then changed = True
      If changed Then
        _unit_quantity = value
        PropertyHasChanged("unit_quantity")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Identifies the price unit this row describes. One stock item has as many rows as it has price
  ''' units.
  ''' </summary>
  <DataMember()>
  Public Overridable Property priceno As Integer?
    Get
      Return _priceno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _priceno.HasValue Then changed = True
      ElseIf Not value.Equals(_priceno) Then
        changed = True
      End If
      If changed Then
        _priceno = value
        PropertyHasChanged("priceno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Whole-item figure from STMASTER, not per unit or per warehouse. TransferFromWarehouseLevel
  ''' adds it to the warehouse quantity_available before dividing, so both must be in the same base
  ''' unit. onorder itself is never divided.
  ''' </summary>
  <DataMember()>
  Public Overridable Property onorder As Decimal
    Get
      Return _onorder
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _onorder <> value Then changed = True
      If changed Then
        _onorder = value
        PropertyHasChanged("onorder")
      End If
    End Set
  End Property

  ''' <summary>
  ''' STMASTER.REORDERLEVEL, repeated on every unit row. stockmargin was computed from this value in
  ''' the query, so setting it here leaves stockmargin as it was loaded.
  ''' </summary>
  <DataMember()>
  Public Overridable Property reorderlevel As Decimal
    Get
      Return _reorderlevel
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _reorderlevel <> value Then changed = True
      If changed Then
        _reorderlevel = value
        PropertyHasChanged("reorderlevel")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Computed in the query as INSTOCK minus REORDERLEVEL over all warehouses, e.g. 10 - 4 = 6. A
  ''' null in either loads as 0. It is not recomputed when instock is replaced by a warehouse
  ''' figure.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stockmargin As Decimal
    Get
      Return _stockmargin
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _stockmargin <> value Then changed = True
      If changed Then
        _stockmargin = value
        PropertyHasChanged("stockmargin")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Typed as String, while supplierno is an Integer?, so the two are not interchangeable. It loads
  ''' through GetString from a reader and through CStr from a dictionary.
  ''' </summary>
  <DataMember()>
  Public Overridable Property supplierstno As String
    Get
      Return _supplierstno
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _supplierstno IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_supplierstno) Then
        changed = True
      End If
      If changed Then
        _supplierstno = value
        PropertyHasChanged("supplierstno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' CRMASTER is joined on this number. When no creditor matches, crcode and supplier_nametrading
  ''' load as Nothing while supplierno keeps its value.
  ''' </summary>
  <DataMember()>
  Public Overridable Property supplierno As Integer?
    Get
      Return _supplierno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _supplierno.HasValue Then changed = True
      ElseIf Not value.Equals(_supplierno) Then
        changed = True
      End If
      If changed Then
        _supplierno = value
        PropertyHasChanged("supplierno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Looked up through supplierno at query time. Setting supplierno on the record refreshes neither
  ''' this field nor supplier_nametrading.
  ''' </summary>
  <DataMember()>
  Public Overridable Property crcode As String
    Get
      Return _crcode
    End Get
    Set(value As String)
      Dim changed As Boolean = False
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

  ''' <summary>
  ''' CRMASTER.NAMETRADING, renamed by a lower-case alias in the select. Like crcode, it is Nothing
  ''' whenever no creditor matches STMASTER.SUPPLIERNO.
  ''' </summary>
  <DataMember()>
  Public Overridable Property supplier_nametrading As String
    Get
      Return _supplier_nametrading
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _supplier_nametrading IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_supplier_nametrading) Then
        changed = True
      End If
      If changed Then
        _supplier_nametrading = value
        PropertyHasChanged("supplier_nametrading")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The select has no WHERE clause, so inactive items come back as well, and this flag is what
  ''' tells them apart. A null column loads as False.
  ''' </summary>
  <DataMember()>
  Public Overridable Property isactive As Boolean
    Get
      Return _isactive
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _isactive <> value Then changed = True
      If changed Then
        _isactive = value
        PropertyHasChanged("isactive")
      End If
    End Set
  End Property

  ''' <summary>
  ''' pr1 to pr9, together with pr10, give ten price levels per unit row, each with an _inc and an
  ''' _exc variant. All of them come from STOCK_UNIT_PRICE and load as 0 when the item has no unit
  ''' row, so a zero price cannot be told apart from a missing one.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pr1_inc As Decimal
    Get
      Return _pr1_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr1_inc <> value Then changed = True
      If changed Then
        _pr1_inc = value
        PropertyHasChanged("pr1_inc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Level 2 of the same per-unit price set. It is loaded, compared and stored exactly like
  ''' pr1_inc.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pr2_inc As Decimal
    Get
      Return _pr2_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr2_inc <> value Then changed = True
      If changed Then
        _pr2_inc = value
        PropertyHasChanged("pr2_inc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr3_inc As Decimal
    Get
      Return _pr3_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr3_inc <> value Then changed = True
      If changed Then
        _pr3_inc = value
        PropertyHasChanged("pr3_inc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr4_inc As Decimal
    Get
      Return _pr4_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr4_inc <> value Then changed = True
      If changed Then
        _pr4_inc = value
        PropertyHasChanged("pr4_inc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr5_inc As Decimal
    Get
      Return _pr5_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr5_inc <> value Then changed = True
      If changed Then
        _pr5_inc = value
        PropertyHasChanged("pr5_inc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr6_inc As Decimal
    Get
      Return _pr6_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr6_inc <> value Then changed = True
      If changed Then
        _pr6_inc = value
        PropertyHasChanged("pr6_inc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr7_inc As Decimal
    Get
      Return _pr7_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr7_inc <> value Then changed = True
      If changed Then
        _pr7_inc = value
        PropertyHasChanged("pr7_inc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr8_inc As Decimal
    Get
      Return _pr8_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr8_inc <> value Then changed = True
      If changed Then
        _pr8_inc = value
        PropertyHasChanged("pr8_inc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Last of the nine numbered _inc levels before pr10_inc. Its _exc partner is pr9_exc.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pr9_inc As Decimal
    Get
      Return _pr9_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr9_inc <> value Then changed = True
      If changed Then
        _pr9_inc = value
        PropertyHasChanged("pr9_inc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' No code in this class derives _exc prices from _inc prices or the reverse. Setting pr1_exc to
  ''' 10, for example, leaves pr1_inc at its loaded value.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pr1_exc As Decimal
    Get
      Return _pr1_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr1_exc <> value Then changed = True
      If changed Then
        _pr1_exc = value
        PropertyHasChanged("pr1_exc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr2_exc As Decimal
    Get
      Return _pr2_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr2_exc <> value Then changed = True
      If changed Then
        _pr2_exc = value
        PropertyHasChanged("pr2_exc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr3_exc As Decimal
    Get
      Return _pr3_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr3_exc <> value Then changed = True
      If changed Then
        _pr3_exc = value
        PropertyHasChanged("pr3_exc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr4_exc As Decimal
    Get
      Return _pr4_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr4_exc <> value Then changed = True
      If changed Then
        _pr4_exc = value
        PropertyHasChanged("pr4_exc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr5_exc As Decimal
    Get
      Return _pr5_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr5_exc <> value Then changed = True
      If changed Then
        _pr5_exc = value
        PropertyHasChanged("pr5_exc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr6_exc As Decimal
    Get
      Return _pr6_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr6_exc <> value Then changed = True
      If changed Then
        _pr6_exc = value
        PropertyHasChanged("pr6_exc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr7_exc As Decimal
    Get
      Return _pr7_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr7_exc <> value Then changed = True
      If changed Then
        _pr7_exc = value
        PropertyHasChanged("pr7_exc")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pr8_exc As Decimal
    Get
      Return _pr8_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr8_exc <> value Then changed = True
      If changed Then
        _pr8_exc = value
        PropertyHasChanged("pr8_exc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Last of the numbered _exc levels. Together with pr10_exc, it completes the ten _exc prices of
  ''' the unit row.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pr9_exc As Decimal
    Get
      Return _pr9_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _pr9_exc <> value Then changed = True
      If changed Then
        _pr9_exc = value
        PropertyHasChanged("pr9_exc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Read from STGROUPS.GROUPNO rather than STMASTER.GROUPNO, so it has no value whenever the group
  ''' row is missing. That is the same case in which stockgroup is Nothing.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stockgroupno As Integer?
    Get
      Return _stockgroupno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _stockgroupno.HasValue Then changed = True
      ElseIf Not value.Equals(_stockgroupno) Then
        changed = True
      End If
      If changed Then
        _stockgroupno = value
        PropertyHasChanged("stockgroupno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' STMASTER.HASPIC, read with GetBoolean. A null column loads as False, the same as an explicit
  ''' False.
  ''' </summary>
  <DataMember()>
  Public Overridable Property haspic As Boolean
    Get
      Return _haspic
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _haspic <> value Then changed = True
      If changed Then
        _haspic = value
        PropertyHasChanged("haspic")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The select does not filter on IS_WEB, so items with False are returned alongside the rest.
  ''' </summary>
  <DataMember()>
  Public Overridable Property is_web As Boolean
    Get
      Return _is_web
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _is_web <> value Then changed = True
      If changed Then
        _is_web = value
        PropertyHasChanged("is_web")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Earliest estimated arrival over orders that are placed, not cancelled and not arrived,
  ''' counting only lines for this item still short of their ordered quantity. It is Nothing when no
  ''' such line exists.
  ''' </summary>
  <DataMember()>
  Public Overridable Property min_eta As DateTime?
    Get
      Return _min_eta
    End Get
    Set(value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _min_eta.HasValue Then changed = True
      ElseIf Not value.Equals(_min_eta) Then
        changed = True
      End If
      If changed Then
        _min_eta = value
        PropertyHasChanged("min_eta")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Second item-level description from STMASTER. Like description1, it repeats on every unit row
  ''' and is Nothing when the column is null.
  ''' </summary>
  <DataMember()>
  Public Overridable Property description2 As String
    Get
      Return _description2
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _description2 IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_description2) Then
        changed = True
      End If
      If changed Then
        _description2 = value
        PropertyHasChanged("description2")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The query adds STOCK_AVAILABLE and ONORDER without coalesce, so a null in either loads as 0
  ''' rather than as the other figure. Example: 5 available and 3 on order gives 8.
  ''' TransferFromWarehouseLevel replaces it with the warehouse figure.
  ''' </summary>
  <DataMember()>
  Public Overridable Property available_plus_onorder As Decimal
    Get
      Return _available_plus_onorder
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _available_plus_onorder <> value Then changed = True
      If changed Then
        _available_plus_onorder = value
        PropertyHasChanged("available_plus_onorder")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Coalesced in the query, so a null reserved-on-order reads as 0.
  ''' </summary>
  <DataMember()>
  Public Overridable Property onorder_reserved As Decimal
    Get
      Return _onorder_reserved
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _onorder_reserved <> value Then changed = True
      If changed Then
        _onorder_reserved = value
        PropertyHasChanged("onorder_reserved")
      End If
    End Set
  End Property

  ''' <summary>
  ''' STOCK_RESERVED plus ONORDER_RESERVED, each coalesced to 0, e.g. 3 + 2 = 5. It is never null
  ''' from the query and is not updated when stock_reserved changes.
  ''' </summary>
  <DataMember()>
  Public Overridable Property reserved_total As Decimal
    Get
      Return _reserved_total
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _reserved_total <> value Then changed = True
      If changed Then
        _reserved_total = value
        PropertyHasChanged("reserved_total")
      End If
    End Set
  End Property

  ''' <summary>
  ''' pricelist1 to pricelist6 are item-level flags from STMASTER. All unit rows of an item share
  ''' them, unlike the per-unit prices, and a null loads as False.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pricelist1 As Boolean
    Get
      Return _pricelist1
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _pricelist1 <> value Then changed = True
      If changed Then
        _pricelist1 = value
        PropertyHasChanged("pricelist1")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pricelist2 As Boolean
    Get
      Return _pricelist2
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _pricelist2 <> value Then changed = True
      If changed Then
        _pricelist2 = value
        PropertyHasChanged("pricelist2")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pricelist3 As Boolean
    Get
      Return _pricelist3
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _pricelist3 <> value Then changed = True
      If changed Then
        _pricelist3 = value
        PropertyHasChanged("pricelist3")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pricelist4 As Boolean
    Get
      Return _pricelist4
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _pricelist4 <> value Then changed = True
      If changed Then
        _pricelist4 = value
        PropertyHasChanged("pricelist4")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pricelist5 As Boolean
    Get
      Return _pricelist5
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _pricelist5 <> value Then changed = True
      If changed Then
        _pricelist5 = value
        PropertyHasChanged("pricelist5")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property pricelist6 As Boolean
    Get
      Return _pricelist6
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _pricelist6 <> value Then changed = True
      If changed Then
        _pricelist6 = value
        PropertyHasChanged("pricelist6")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Descriptions of the custom lists come from LEFT JOINs. An item without an entry in a list gets
  ''' Nothing here.
  ''' </summary>
  <DataMember()>
  Public Overridable Property customlist1_description As String
    Get
      Return _customlist1_description
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _customlist1_description IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_customlist1_description) Then
        changed = True
      End If
      If changed Then
        _customlist1_description = value
        PropertyHasChanged("customlist1_description")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Uses the same LEFT JOIN shape as list 1, but on CUSTOM_LIST2NO. Lists 3 and 4 use their own
  ''' number columns, so each description can be Nothing independently of the others.
  ''' </summary>
  <DataMember()>
  Public Overridable Property customlist2_description As String
    Get
      Return _customlist2_description
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _customlist2_description IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_customlist2_description) Then
        changed = True
      End If
      If changed Then
        _customlist2_description = value
        PropertyHasChanged("customlist2_description")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property customlist3_description As String
    Get
      Return _customlist3_description
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _customlist3_description IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_customlist3_description) Then
        changed = True
      End If
      If changed Then
        _customlist3_description = value
        PropertyHasChanged("customlist3_description")
      End If
    End Set
  End Property

  <DataMember()>
  Public Overridable Property customlist4_description As String
    Get
      Return _customlist4_description
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _customlist4_description IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_customlist4_description) Then
        changed = True
      End If
      If changed Then
        _customlist4_description = value
        PropertyHasChanged("customlist4_description")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Name from STOCK_STATUS, joined on STMASTER.STATUSNO. It is Nothing when STATUSNO is null or
  ''' has no matching status row.
  ''' </summary>
  <DataMember()>
  Public Overridable Property status As String
    Get
      Return _status
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _status IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_status) Then
        changed = True
      End If
      If changed Then
        _status = value
        PropertyHasChanged("status")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Loaded from the same column as instock. The global_ pairs let the unprefixed copies be
  ''' replaced with warehouse figures while these keep the whole-item values. global_instock is the
  ''' only global_ figure TransferFromWarehouseLevel changes: it divides it by unit_quantity.
  ''' </summary>
  <DataMember()>
  Public Overridable Property global_instock As Decimal
    Get
      Return _global_instock
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _global_instock <> value Then changed = True
      If changed Then
        _global_instock = value
        PropertyHasChanged("global_instock")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Loaded as the all-warehouse total. After TransferFromWarehouseLevel it holds this warehouse's
  ''' quantity in sales units, e.g. 24 on hand with unit_quantity 6 gives 4.
  ''' </summary>
  <DataMember()>
  Public Overridable Property instock As Decimal
    Get
      Return _instock
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _instock <> value Then changed = True
      If changed Then
        _instock = value
        PropertyHasChanged("instock")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Whole-item STMASTER.STOCK_AVAILABLE, loaded from the same column as stock_available, so the
  ''' two start out equal.
  ''' </summary>
  <DataMember()>
  Public Overridable Property global_stock_available As Decimal
    Get
      Return _global_stock_available
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _global_stock_available <> value Then changed = True
      If changed Then
        _global_stock_available = value
        PropertyHasChanged("global_stock_available")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Only the query adds this figure into available_plus_onorder. Setting it on the record leaves
  ''' that sum as loaded. For example, 5 available and 3 on order load as 8, and setting
  ''' stock_available to 7 still leaves 8.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stock_available As Decimal
    Get
      Return _stock_available
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _stock_available <> value Then changed = True
      If changed Then
        _stock_available = value
        PropertyHasChanged("stock_available")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Copied without coalesce, yet a null still reads as 0 because the field is a Decimal. That is
  ''' the same 0 the coalesce inside reserved_total uses for this column.
  ''' </summary>
  <DataMember()>
  Public Overridable Property global_stock_reserved As Decimal
    Get
      Return _global_stock_reserved
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _global_stock_reserved <> value Then changed = True
      If changed Then
        _global_stock_reserved = value
        PropertyHasChanged("global_stock_reserved")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Setting this does not update reserved_total, which was summed from the same column at query
  ''' time.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stock_reserved As Decimal
    Get
      Return _stock_reserved
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _stock_reserved <> value Then changed = True
      If changed Then
        _stock_reserved = value
        PropertyHasChanged("stock_reserved")
      End If
    End Set
  End Property

  ''' <summary>
  ''' True when this row's price unit is the stock item's main unit. The query returns it as 1 or 0
  ''' by comparing PRICENO with MAIN_UNITNO.
  ''' </summary>
  <DataMember()>
  Public Overridable Property is_mainunit As Boolean
    Get
      Return _is_mainunit
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _is_mainunit <> value Then changed = True
      If changed Then
        _is_mainunit = value
        PropertyHasChanged("is_mainunit")
      End If
    End Set
  End Property

  ''' <summary>
  ''' STMASTER.STOCK_SHORTAGE is copied as stored. The query computes nothing for either shortage
  ''' field.
  ''' </summary>
  <DataMember()>
  Public Overridable Property global_stock_shortage As Decimal
    Get
      Return _global_stock_shortage
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _global_stock_shortage <> value Then changed = True
      If changed Then
        _global_stock_shortage = value
        PropertyHasChanged("global_stock_shortage")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Loaded from the same column as global_stock_shortage. A setter call changes only this copy.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stock_shortage As Decimal
    Get
      Return _stock_shortage
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _stock_shortage <> value Then changed = True
      If changed Then
        _stock_shortage = value
        PropertyHasChanged("stock_shortage")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Copied without coalesce, so a null loads as 0. The unreserved expressions coalesce the same
  ''' column explicitly, which gives the same 0 in their subtraction.
  ''' </summary>
  <DataMember()>
  Public Overridable Property global_confirmed_demand As Decimal
    Get
      Return _global_confirmed_demand
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _global_confirmed_demand <> value Then changed = True
      If changed Then
        _global_confirmed_demand = value
        PropertyHasChanged("global_confirmed_demand")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Changing this does not recompute stock_unreserved or global_stock_unreserved, even though both
  ''' were derived from this column in the query.
  ''' </summary>
  <DataMember()>
  Public Overridable Property confirmed_demand As Decimal
    Get
      Return _confirmed_demand
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _confirmed_demand <> value Then changed = True
      If changed Then
        _confirmed_demand = value
        PropertyHasChanged("confirmed_demand")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Built from the same expression as stock_unreserved. For example, INSTOCK 10 and confirmed
  ''' demand 4 give 6 in both fields right after a load.
  ''' </summary>
  <DataMember()>
  Public Overridable Property global_stock_unreserved As Decimal
    Get
      Return _global_stock_unreserved
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _global_stock_unreserved <> value Then changed = True
      If changed Then
        _global_stock_unreserved = value
        PropertyHasChanged("global_stock_unreserved")
      End If
    End Set
  End Property

  ''' <summary>
  ''' INSTOCK minus confirmed demand, with nulls taken as 0. It goes negative when demand exceeds
  ''' stock, e.g. 2 - 5 = -3. TransferFromWarehouseLevel recomputes it from the warehouse level in
  ''' the same way.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stock_unreserved As Decimal
    Get
      Return _stock_unreserved
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _stock_unreserved <> value Then changed = True
      If changed Then
        _stock_unreserved = value
        PropertyHasChanged("stock_unreserved")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Taken from the STOCK_SUPPLIER row matching both the item and its main supplier. It is 0 when
  ''' the item has no supplier or no such row.
  ''' </summary>
  <DataMember()>
  Public Overridable Property supplier_stock_onhand As Decimal
    Get
      Return _supplier_stock_onhand
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _supplier_stock_onhand <> value Then changed = True
      If changed Then
        _supplier_stock_onhand = value
        PropertyHasChanged("supplier_stock_onhand")
      End If
    End Set
  End Property

  ''' <summary>
  ''' With no begin or end date, special_active is 0 for this unit.
  ''' </summary>
  <DataMember()>
  Public Overridable Property special_begin As DateTime?
    Get
      Return _special_begin
    End Get
    Set(value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _special_begin.HasValue Then changed = True
      ElseIf Not value.Equals(_special_begin) Then
        changed = True
      End If
      If changed Then
        _special_begin = value
        PropertyHasChanged("special_begin")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Last day of the special, inclusive in the query's comparison. special_active was computed
  ''' against the loaded value and does not follow changes made through this setter.
  ''' </summary>
  <DataMember()>
  Public Overridable Property special_end As DateTime?
    Get
      Return _special_end
    End Get
    Set(value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _special_end.HasValue Then changed = True
      ElseIf Not value.Equals(_special_end) Then
        changed = True
      End If
      If changed Then
        _special_end = value
        PropertyHasChanged("special_end")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Loaded from the unit row whether or not the special is active, so the figure alone does not
  ''' tell whether it applies.
  ''' </summary>
  <DataMember()>
  Public Overridable Property special_exc As Decimal
    Get
      Return _special_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _special_exc <> value Then changed = True
      If changed Then
        _special_exc = value
        PropertyHasChanged("special_exc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Like special_exc, it holds the stored special price even outside the special period. An item
  ''' without units loads 0 here.
  ''' </summary>
  <DataMember()>
  Public Overridable Property special_inc As Decimal
    Get
      Return _special_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _special_inc <> value Then changed = True
      If changed Then
        _special_inc = value
        PropertyHasChanged("special_inc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Read straight from the unit row. The query leaves it out of special_active, which depends only
  ''' on the dates.
  ''' </summary>
  <DataMember()>
  Public Overridable Property special_while_stocklasts As Boolean
    Get
      Return _special_while_stocklasts
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _special_while_stocklasts <> value Then changed = True
      If changed Then
        _special_while_stocklasts = value
        PropertyHasChanged("special_while_stocklasts")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Worked out in the query by comparing CURRENT_DATE with begin and end, both inclusive. It
  ''' reflects the day the rows were read and does not change while the record is held. A null begin
  ''' or end makes the condition unknown, which IIF treats as false, giving 0. Example: begin on the
  ''' 1st and end on the 10th is active from the 1st through the 10th.
  ''' </summary>
  <DataMember()>
  Public Overridable Property special_active As Boolean
    Get
      Return _special_active
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _special_active <> value Then changed = True
      If changed Then
        _special_active = value
        PropertyHasChanged("special_active")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Item-level STMASTER.BOM flag, shared by every unit row of the item. A null loads as False.
  ''' </summary>
  <DataMember()>
  Public Overridable Property bom As Boolean
    Get
      Return _bom
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _bom <> value Then changed = True
      If changed Then
        _bom = value
        PropertyHasChanged("bom")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Comes from unitbuy, a second join to STOCK_UNIT_PRICE on STMASTER.BUYING_UNITNO. Every row of
  ''' an item therefore names the buying unit, whichever sales unit the row describes.
  ''' </summary>
  <DataMember()>
  Public Overridable Property buy_unit_name As String
    Get
      Return _buy_unit_name
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _buy_unit_name IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_buy_unit_name) Then
        changed = True
      End If
      If changed Then
        _buy_unit_name = value
        PropertyHasChanged("buy_unit_name")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Comes from the buying unit joined on STMASTER.BUYING_UNITNO. A missing buying unit loads as 0,
  ''' and CalcBuyingUnit then copies the sales-unit figures instead of converting them.
  ''' </summary>
  <DataMember()>
  Public Overridable Property buy_unit_quantity As Decimal
    Get
      Return _buy_unit_quantity
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _buy_unit_quantity <> value Then changed = True
      If changed Then
        _buy_unit_quantity = value
        PropertyHasChanged("buy_unit_quantity")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The query always returns 0 here. Only CalcBuyingUnit sets a real figure, rounded to two
  ''' places.
  ''' </summary>
  <DataMember()>
  Public Overridable Property buy_unit_onhand_global As Decimal
    Get
      Return _buy_unit_onhand_global
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _buy_unit_onhand_global <> value Then changed = True
      If changed Then
        _buy_unit_onhand_global = value
        PropertyHasChanged("buy_unit_onhand_global")
      End If
    End Set
  End Property

  ''' <summary>
  ''' CalcBuyingUnit derives this from instock, so running it before TransferFromWarehouseLevel
  ''' converts the all-warehouse total instead of the warehouse figure. Example: instock 4,
  ''' unit_quantity 6, buy_unit_quantity 12 gives 2.00.
  ''' </summary>
  <DataMember()>
  Public Overridable Property buy_unit_onhand_warehouse As Decimal
    Get
      Return _buy_unit_onhand_warehouse
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _buy_unit_onhand_warehouse <> value Then changed = True
      If changed Then
        _buy_unit_onhand_warehouse = value
        PropertyHasChanged("buy_unit_onhand_warehouse")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Aliased from STOCK_UNIT_PRICE.VISIBLE_SALES, so the flag belongs to the unit row rather than
  ''' the item. An item without units loads False.
  ''' </summary>
  <DataMember()>
  Public Overridable Property show_on_invoicestocklookup As Boolean
    Get
      Return _show_on_invoicestocklookup
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _show_on_invoicestocklookup <> value Then changed = True
      If changed Then
        _show_on_invoicestocklookup = value
        PropertyHasChanged("show_on_invoicestocklookup")
      End If
    End Set
  End Property


  ''' <summary>
  ''' Name-to-type map of all 81 columns, sized to its entry count. Each name must equal a property
  ''' name, a _ToDictionary key and a lower-cased column alias in the query. The nullable types mark
  ''' the columns that keep a null as no value rather than 0.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    ' Each call builds a new dictionary, so one caller can change its copy without affecting any
    ' other. A repeated key in this initializer would make the hidden Add calls throw
    ' ArgumentException on every call.
    Return New Dictionary(Of String, Type)(81) From {
      {"stcode", GetType(String)},
      {"description1", GetType(String)},
      {"barcode", GetType(String)},
      {"stockgroup", GetType(String)},
      {"stockno", GetType(Integer?)},
      {"pr10_inc", GetType(Decimal)},
      {"pr10_exc", GetType(Decimal)},
      {"unit_name", GetType(String)},
      {"unit_quantity", GetType(Decimal)},
      {"priceno", GetType(Integer?)},
      {"onorder", GetType(Decimal)},
      {"reorderlevel", GetType(Decimal)},
      {"stockmargin", GetType(Decimal)},
      {"supplierstno", GetType(String)},
      {"supplierno", GetType(Integer?)},
      {"crcode", GetType(String)},
      {"supplier_nametrading", GetType(String)},
      {"isactive", GetType(Boolean)},
      {"pr1_inc", GetType(Decimal)},
      {"pr2_inc", GetType(Decimal)},
      {"pr3_inc", GetType(Decimal)},
      {"pr4_inc", GetType(Decimal)},
      {"pr5_inc", GetType(Decimal)},
      {"pr6_inc", GetType(Decimal)},
      {"pr7_inc", GetType(Decimal)},
      {"pr8_inc", GetType(Decimal)},
      {"pr9_inc", GetType(Decimal)},
      {"pr1_exc", GetType(Decimal)},
      {"pr2_exc", GetType(Decimal)},
      {"pr3_exc", GetType(Decimal)},
      {"pr4_exc", GetType(Decimal)},
      {"pr5_exc", GetType(Decimal)},
      {"pr6_exc", GetType(Decimal)},
      {"pr7_exc", GetType(Decimal)},
      {"pr8_exc", GetType(Decimal)},
      {"pr9_exc", GetType(Decimal)},
      {"stockgroupno", GetType(Integer?)},
      {"haspic", GetType(Boolean)},
      {"is_web", GetType(Boolean)},
      {"min_eta", GetType(DateTime?)},
      {"description2", GetType(String)},
      {"available_plus_onorder", GetType(Decimal)},
      {"onorder_reserved", GetType(Decimal)},
      {"reserved_total", GetType(Decimal)},
      {"pricelist1", GetType(Boolean)},
      {"pricelist2", GetType(Boolean)},
      {"pricelist3", GetType(Boolean)},
      {"pricelist4", GetType(Boolean)},
      {"pricelist5", GetType(Boolean)},
      {"pricelist6", GetType(Boolean)},
      {"customlist1_description", GetType(String)},
      {"customlist2_description", GetType(String)},
      {"customlist3_description", GetType(String)},
      {"customlist4_description", GetType(String)},
      {"status", GetType(String)},
      {"global_instock", GetType(Decimal)},
      {"instock", GetType(Decimal)},
      {"global_stock_available", GetType(Decimal)},
      {"stock_available", GetType(Decimal)},
      {"global_stock_reserved", GetType(Decimal)},
      {"stock_reserved", GetType(Decimal)},
      {"is_mainunit", GetType(Boolean)},
      {"global_stock_shortage", GetType(Decimal)},
      {"stock_shortage", GetType(Decimal)},
      {"global_confirmed_demand", GetType(Decimal)},
      {"confirmed_demand", GetType(Decimal)},
      {"global_stock_unreserved", GetType(Decimal)},
      {"stock_unreserved", GetType(Decimal)},
      {"supplier_stock_onhand", GetType(Decimal)},
      {"special_begin", GetType(DateTime?)},
      {"special_end", GetType(DateTime?)},
      {"special_exc", GetType(Decimal)},
      {"special_inc", GetType(Decimal)},
      {"special_while_stocklasts", GetType(Boolean)},
      {"special_active", GetType(Boolean)},
      {"bom", GetType(Boolean)},
      {"buy_unit_name", GetType(String)},
      {"buy_unit_quantity", GetType(Decimal)},
      {"buy_unit_onhand_global", GetType(Decimal)},
      {"buy_unit_onhand_warehouse", GetType(Decimal)},
      {"show_on_invoicestocklookup", GetType(Boolean)}
    }
  End Function

  ' ReSharper disable once RedundantAssignment
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

    ' Fills the backing fields from name/value pairs without raising PropertyHasChanged. Only keys
    ' that are present are applied, so a partial dictionary updates just those fields and leaves
    ' the rest as they were. A DBNull value resets the field to Nothing: 0 for Decimal, False for
    ' Boolean, no value for the nullable types. Keys are matched with whatever comparer the
    ' caller's dictionary uses and must equal the names _ToDictionary writes.
    Dim it As Object = Nothing

    ' it is only read inside a branch whose lookup succeeded, so a value left over from an earlier
    ' key is never applied to the wrong field.
    If dict.TryGetValue("stcode", it) Then

      ' DBNull has a single shared instance, so a reference test catches every database null. A
      ' plain Nothing value is not DBNull and goes on to the conversion instead.
      If it Is DBNull.Value Then
        _stcode = Nothing
      Else
        ' CStr turns a non-string value into text, so a number under a string key loads as its
        ' formatted digits instead of failing.
        _stcode = CStr(it)
      End If

    End If

    If dict.TryGetValue("description1", it) Then

      If it Is DBNull.Value Then
        _description1 = Nothing
      Else
        _description1 = CStr(it)
      End If

    End If

    If dict.TryGetValue("barcode", it) Then

      If it Is DBNull.Value Then
        _barcode = Nothing
      Else
        _barcode = CStr(it)
      End If

    End If

    If dict.TryGetValue("stockgroup", it) Then

      If it Is DBNull.Value Then
        _stockgroup = Nothing
      Else
        _stockgroup = CStr(it)
      End If

    End If

    If dict.TryGetValue("stockno", it) Then

      If it Is DBNull.Value Then
        _stockno = Nothing
      Else
        ' DirectCast only unboxes an Integer, so a value boxed as Long, Short, Decimal or String
        ' throws InvalidCastException here. CDec would accept those for the decimal keys. A
        ' Nothing value unboxes to an Integer? with no value.
        _stockno = DirectCast(it, Integer?)
      End If

    End If

    If dict.TryGetValue("pr10_inc", it) Then

      If it Is DBNull.Value Then
        ' Assigning Nothing to a Decimal stores 0, so a null price and a zero price load
        ' identically.
        _pr10_inc = Nothing
      Else
        ' CDec accepts any numeric type and numeric strings. Strings are parsed with the current
        ' culture, so "1,5" can read differently on machines with different settings.
        _pr10_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr10_exc", it) Then

      If it Is DBNull.Value Then
        _pr10_exc = Nothing
      Else
        _pr10_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("unit_name", it) Then

      If it Is DBNull.Value Then
        _unit_name = Nothing
      Else
        _unit_name = CStr(it)
      End If

    End If

    If dict.TryGetValue("unit_quantity", it) Then

      If it Is DBNull.Value Then
        _unit_quantity = Nothing
      Else
        _unit_quantity = CDec(it)
      End If

    End If

    ' Follows the same DirectCast rule as stockno. The map has to hold a boxed Integer or DBNull
    ' here, which is what _ToDictionary and a typed reader both supply.
    If dict.TryGetValue("priceno", it) Then

      If it Is DBNull.Value Then
        _priceno = Nothing
      Else
        _priceno = DirectCast(it, Integer?)
      End If

    End If

    If dict.TryGetValue("onorder", it) Then

      If it Is DBNull.Value Then
        _onorder = Nothing
      Else
        _onorder = CDec(it)
      End If

    End If

    If dict.TryGetValue("reorderlevel", it) Then

      If it Is DBNull.Value Then
        _reorderlevel = Nothing
      Else
        _reorderlevel = CDec(it)
      End If

    End If

    If dict.TryGetValue("stockmargin", it) Then

      If it Is DBNull.Value Then
        _stockmargin = Nothing
      Else
        _stockmargin = CDec(it)
      End If

    End If

    If dict.TryGetValue("supplierstno", it) Then

      If it Is DBNull.Value Then
        _supplierstno = Nothing
      Else
        _supplierstno = CStr(it)
      End If

    End If

    ' A boxed Long or Short under this key throws InvalidCastException, and the fields after it in
    ' this method are then left as they were.
    If dict.TryGetValue("supplierno", it) Then

      If it Is DBNull.Value Then
        _supplierno = Nothing
      Else
        _supplierno = DirectCast(it, Integer?)
      End If

    End If

    If dict.TryGetValue("crcode", it) Then

      If it Is DBNull.Value Then
        _crcode = Nothing
      Else
        _crcode = CStr(it)
      End If

    End If

    If dict.TryGetValue("supplier_nametrading", it) Then

      If it Is DBNull.Value Then
        _supplier_nametrading = Nothing
      Else
        _supplier_nametrading = CStr(it)
      End If

    End If

    If dict.TryGetValue("isactive", it) Then

      If it Is DBNull.Value Then
        ' Nothing for a Boolean is False, so a null flag reads as not set.
        _isactive = Nothing
      Else
        ' CBool accepts numbers as well as Booleans, with any nonzero value giving True. The 1/0
        ' flags the query computes convert directly.
        _isactive = CBool(it)
      End If

    End If

    ' From this line through pr9_exc, each price key converts with CDec. A numeric string in the
    ' map is therefore accepted, while a non-numeric one throws InvalidCastException.
    If dict.TryGetValue("pr1_inc", it) Then

      If it Is DBNull.Value Then
        _pr1_inc = Nothing
      Else
        _pr1_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr2_inc", it) Then

      If it Is DBNull.Value Then
        _pr2_inc = Nothing
      Else
        _pr2_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr3_inc", it) Then

      If it Is DBNull.Value Then
        _pr3_inc = Nothing
      Else
        _pr3_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr4_inc", it) Then

      If it Is DBNull.Value Then
        _pr4_inc = Nothing
      Else
        _pr4_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr5_inc", it) Then

      If it Is DBNull.Value Then
        _pr5_inc = Nothing
      Else
        _pr5_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr6_inc", it) Then

      If it Is DBNull.Value Then
        _pr6_inc = Nothing
      Else
        _pr6_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr7_inc", it) Then

      If it Is DBNull.Value Then
        _pr7_inc = Nothing
      Else
        _pr7_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr8_inc", it) Then

      If it Is DBNull.Value Then
        _pr8_inc = Nothing
      Else
        _pr8_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr9_inc", it) Then

      If it Is DBNull.Value Then
        _pr9_inc = Nothing
      Else
        _pr9_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr1_exc", it) Then

      If it Is DBNull.Value Then
        _pr1_exc = Nothing
      Else
        _pr1_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr2_exc", it) Then

      If it Is DBNull.Value Then
        _pr2_exc = Nothing
      Else
        _pr2_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr3_exc", it) Then

      If it Is DBNull.Value Then
        _pr3_exc = Nothing
      Else
        _pr3_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr4_exc", it) Then

      If it Is DBNull.Value Then
        _pr4_exc = Nothing
      Else
        _pr4_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr5_exc", it) Then

      If it Is DBNull.Value Then
        _pr5_exc = Nothing
      Else
        _pr5_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr6_exc", it) Then

      If it Is DBNull.Value Then
        _pr6_exc = Nothing
      Else
        _pr6_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr7_exc", it) Then

      If it Is DBNull.Value Then
        _pr7_exc = Nothing
      Else
        _pr7_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr8_exc", it) Then

      If it Is DBNull.Value Then
        _pr8_exc = Nothing
      Else
        _pr8_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("pr9_exc", it) Then

      If it Is DBNull.Value Then
        _pr9_exc = Nothing
      Else
        _pr9_exc = CDec(it)
      End If

    End If

    ' Needs a boxed Integer, as priceno and supplierno do. A group number carried as text fails
    ' here instead of being parsed.
    If dict.TryGetValue("stockgroupno", it) Then

      If it Is DBNull.Value Then
        _stockgroupno = Nothing
      Else
        _stockgroupno = DirectCast(it, Integer?)
      End If

    End If

    ' Besides numbers and Booleans, CBool also parses the strings True and False, so a map read
    ' back from text still loads this flag. Any other text throws InvalidCastException.
    If dict.TryGetValue("haspic", it) Then

      If it Is DBNull.Value Then
        _haspic = Nothing
      Else
        _haspic = CBool(it)
      End If

    End If

    If dict.TryGetValue("is_web", it) Then

      If it Is DBNull.Value Then
        _is_web = Nothing
      Else
        _is_web = CBool(it)
      End If

    End If

    If dict.TryGetValue("min_eta", it) Then

      If it Is DBNull.Value Then
        _min_eta = Nothing
      Else
        ' Needs a boxed DateTime, like the integer keys. A date held as text throws rather than
        ' being parsed.
        _min_eta = DirectCast(it, DateTime?)
      End If

    End If

    If dict.TryGetValue("description2", it) Then

      If it Is DBNull.Value Then
        _description2 = Nothing
      Else
        _description2 = CStr(it)
      End If

    End If

    ' A DBNull here resets the sum to 0 and does not rebuild it from stock_available and onorder.
    If dict.TryGetValue("available_plus_onorder", it) Then

      If it Is DBNull.Value Then
        _available_plus_onorder = Nothing
      Else
        _available_plus_onorder = CDec(it)
      End If

    End If

    If dict.TryGetValue("onorder_reserved", it) Then

      If it Is DBNull.Value Then
        _onorder_reserved = Nothing
      Else
        _onorder_reserved = CDec(it)
      End If

    End If

    If dict.TryGetValue("reserved_total", it) Then

      If it Is DBNull.Value Then
        _reserved_total = Nothing
      Else
        _reserved_total = CDec(it)
      End If

    End If

    If dict.TryGetValue("pricelist1", it) Then

      If it Is DBNull.Value Then
        _pricelist1 = Nothing
      Else
        _pricelist1 = CBool(it)
      End If

    End If

    If dict.TryGetValue("pricelist2", it) Then

      If it Is DBNull.Value Then
        _pricelist2 = Nothing
      Else
        _pricelist2 = CBool(it)
      End If

    End If

    If dict.TryGetValue("pricelist3", it) Then

      If it Is DBNull.Value Then
        _pricelist3 = Nothing
      Else
        _pricelist3 = CBool(it)
      End If

    End If

    If dict.TryGetValue("pricelist4", it) Then

      If it Is DBNull.Value Then
        _pricelist4 = Nothing
      Else
        _pricelist4 = CBool(it)
      End If

    End If

    If dict.TryGetValue("pricelist5", it) Then

      If it Is DBNull.Value Then
        _pricelist5 = Nothing
      Else
        _pricelist5 = CBool(it)
      End If

    End If

    If dict.TryGetValue("pricelist6", it) Then

      If it Is DBNull.Value Then
        _pricelist6 = Nothing
      Else
        _pricelist6 = CBool(it)
      End If

    End If

    ' A LEFT JOIN with no match delivers DBNull for the custom list descriptions, and this branch
    ' turns it back into Nothing.
    If dict.TryGetValue("customlist1_description", it) Then

      If it Is DBNull.Value Then
        _customlist1_description = Nothing
      Else
        _customlist1_description = CStr(it)
      End If

    End If

    If dict.TryGetValue("customlist2_description", it) Then

      If it Is DBNull.Value Then
        _customlist2_description = Nothing
      Else
        _customlist2_description = CStr(it)
      End If

    End If

    If dict.TryGetValue("customlist3_description", it) Then

      If it Is DBNull.Value Then
        _customlist3_description = Nothing
      Else
        _customlist3_description = CStr(it)
      End If

    End If

    If dict.TryGetValue("customlist4_description", it) Then

      If it Is DBNull.Value Then
        _customlist4_description = Nothing
      Else
        _customlist4_description = CStr(it)
      End If

    End If

    If dict.TryGetValue("status", it) Then

      If it Is DBNull.Value Then
        _status = Nothing
      Else
        _status = CStr(it)
      End If

    End If

    ' The global_ keys are separate from their unprefixed partners, so a map can carry a different
    ' value for each, and both are kept as given.
    If dict.TryGetValue("global_instock", it) Then

      If it Is DBNull.Value Then
        _global_instock = Nothing
      Else
        _global_instock = CDec(it)
      End If

    End If

    If dict.TryGetValue("instock", it) Then

      If it Is DBNull.Value Then
        _instock = Nothing
      Else
        _instock = CDec(it)
      End If

    End If

    If dict.TryGetValue("global_stock_available", it) Then

      If it Is DBNull.Value Then
        _global_stock_available = Nothing
      Else
        _global_stock_available = CDec(it)
      End If

    End If

    If dict.TryGetValue("stock_available", it) Then

      If it Is DBNull.Value Then
        _stock_available = Nothing
      Else
        _stock_available = CDec(it)
      End If

    End If

    If dict.TryGetValue("global_stock_reserved", it) Then

      If it Is DBNull.Value Then
        _global_stock_reserved = Nothing
      Else
        _global_stock_reserved = CDec(it)
      End If

    End If

    If dict.TryGetValue("stock_reserved", it) Then

      If it Is DBNull.Value Then
        _stock_reserved = Nothing
      Else
        _stock_reserved = CDec(it)
      End If

    End If

    ' A value written by _ToDictionary is a Boolean. A map filled directly with the query's 1 or 0
    ' works too, because CBool turns 1 into True and 0 into False.
    If dict.TryGetValue("is_mainunit", it) Then

      If it Is DBNull.Value Then
        _is_mainunit = Nothing
      Else
        _is_mainunit = CBool(it)
      End If

    End If

    If dict.TryGetValue("global_stock_shortage", it) Then

      If it Is DBNull.Value Then
        _global_stock_shortage = Nothing
      Else
        _global_stock_shortage = CDec(it)
      End If

    End If

    If dict.TryGetValue("stock_shortage", it) Then

      If it Is DBNull.Value Then
        _stock_shortage = Nothing
      Else
        _stock_shortage = CDec(it)
      End If

    End If

    If dict.TryGetValue("global_confirmed_demand", it) Then

      If it Is DBNull.Value Then
        _global_confirmed_demand = Nothing
      Else
        _global_confirmed_demand = CDec(it)
      End If

    End If

    If dict.TryGetValue("confirmed_demand", it) Then

      If it Is DBNull.Value Then
        _confirmed_demand = Nothing
      Else
        _confirmed_demand = CDec(it)
      End If

    End If

    If dict.TryGetValue("global_stock_unreserved", it) Then

      If it Is DBNull.Value Then
        _global_stock_unreserved = Nothing
      Else
        _global_stock_unreserved = CDec(it)
      End If

    End If

    If dict.TryGetValue("stock_unreserved", it) Then

      If it Is DBNull.Value Then
        _stock_unreserved = Nothing
      Else
        _stock_unreserved = CDec(it)
      End If

    End If

    If dict.TryGetValue("supplier_stock_onhand", it) Then

      If it Is DBNull.Value Then
        _supplier_stock_onhand = Nothing
      Else
        _supplier_stock_onhand = CDec(it)
      End If

    End If

    ' Needs a boxed DateTime. _ToDictionary stores one when the date has a value and Nothing
    ' otherwise, and both unbox back here.
    If dict.TryGetValue("special_begin", it) Then

      If it Is DBNull.Value Then
        _special_begin = Nothing
      Else
        _special_begin = DirectCast(it, DateTime?)
      End If

    End If

    If dict.TryGetValue("special_end", it) Then

      If it Is DBNull.Value Then
        _special_end = Nothing
      Else
        _special_end = DirectCast(it, DateTime?)
      End If

    End If

    If dict.TryGetValue("special_exc", it) Then

      If it Is DBNull.Value Then
        _special_exc = Nothing
      Else
        _special_exc = CDec(it)
      End If

    End If

    If dict.TryGetValue("special_inc", it) Then

      If it Is DBNull.Value Then
        _special_inc = Nothing
      Else
        _special_inc = CDec(it)
      End If

    End If

    If dict.TryGetValue("special_while_stocklasts", it) Then

      If it Is DBNull.Value Then
        _special_while_stocklasts = Nothing
      Else
        _special_while_stocklasts = CBool(it)
      End If

    End If

    If dict.TryGetValue("special_active", it) Then

      If it Is DBNull.Value Then
        _special_active = Nothing
      Else
        _special_active = CBool(it)
      End If

    End If

    If dict.TryGetValue("bom", it) Then

      If it Is DBNull.Value Then
        _bom = Nothing
      Else
        _bom = CBool(it)
      End If

    End If

    If dict.TryGetValue("buy_unit_name", it) Then

      If it Is DBNull.Value Then
        _buy_unit_name = Nothing
      Else
        _buy_unit_name = CStr(it)
      End If

    End If

    If dict.TryGetValue("buy_unit_quantity", it) Then

      If it Is DBNull.Value Then
        _buy_unit_quantity = Nothing
      Else
        _buy_unit_quantity = CDec(it)
      End If

    End If

    ' Unlike the reader path, where the query always supplies 0, a map written by _ToDictionary
    ' carries whatever figure the field held, so this branch can restore a nonzero value.
    If dict.TryGetValue("buy_unit_onhand_global", it) Then

      If it Is DBNull.Value Then
        _buy_unit_onhand_global = Nothing
      Else
        _buy_unit_onhand_global = CDec(it)
      End If

    End If

    If dict.TryGetValue("buy_unit_onhand_warehouse", it) Then

      If it Is DBNull.Value Then
        _buy_unit_onhand_warehouse = Nothing
      Else
        _buy_unit_onhand_warehouse = CDec(it)
      End If

    End If

    ' Last key of the 81. A key present in the map but not handled in this method is ignored
    ' without error.
    If dict.TryGetValue("show_on_invoicestocklookup", it) Then

      If it Is DBNull.Value Then
        _show_on_invoicestocklookup = Nothing
      Else
        _show_on_invoicestocklookup = CBool(it)
      End If

    End If

  End Sub


  ''' <summary>
  ''' Snapshot of the backing fields under the same keys _FromDictionary reads. Nullable fields with
  ''' no value are stored as Nothing, not DBNull, and _FromDictionary unboxes them back to no value.
  ''' Decimal and Boolean fields always carry a value, so a column that was null in the database
  ''' comes back as 0 or False.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' The map uses the default string comparer, so its keys are case-sensitive: looking up STCODE
    ' in upper case finds nothing. Decimals and Booleans are boxed as their own types, which CDec
    ' and CBool in _FromDictionary accept unchanged.
    Return New Dictionary(Of String, Object)(81) From {
      {"stcode", _stcode},
      {"description1", _description1},
      {"barcode", _barcode},
      {"stockgroup", _stockgroup},
      {"stockno", _stockno},
      {"pr10_inc", _pr10_inc},
      {"pr10_exc", _pr10_exc},
      {"unit_name", _unit_name},
      {"unit_quantity", _unit_quantity},
      {"priceno", _priceno},
      {"onorder", _onorder},
      {"reorderlevel", _reorderlevel},
      {"stockmargin", _stockmargin},
      {"supplierstno", _supplierstno},
      {"supplierno", _supplierno},
      {"crcode", _crcode},
      {"supplier_nametrading", _supplier_nametrading},
      {"isactive", _isactive},
      {"pr1_inc", _pr1_inc},
      {"pr2_inc", _pr2_inc},
      {"pr3_inc", _pr3_inc},
      {"pr4_inc", _pr4_inc},
      {"pr5_inc", _pr5_inc},
      {"pr6_inc", _pr6_inc},
      {"pr7_inc", _pr7_inc},
      {"pr8_inc", _pr8_inc},
      {"pr9_inc", _pr9_inc},
      {"pr1_exc", _pr1_exc},
      {"pr2_exc", _pr2_exc},
      {"pr3_exc", _pr3_exc},
      {"pr4_exc", _pr4_exc},
      {"pr5_exc", _pr5_exc},
      {"pr6_exc", _pr6_exc},
      {"pr7_exc", _pr7_exc},
      {"pr8_exc", _pr8_exc},
      {"pr9_exc", _pr9_exc},
      {"stockgroupno", _stockgroupno},
      {"haspic", _haspic},
      {"is_web", _is_web},
      {"min_eta", _min_eta},
      {"description2", _description2},
      {"available_plus_onorder", _available_plus_onorder},
      {"onorder_reserved", _onorder_reserved},
      {"reserved_total", _reserved_total},
      {"pricelist1", _pricelist1},
      {"pricelist2", _pricelist2},
      {"pricelist3", _pricelist3},
      {"pricelist4", _pricelist4},
      {"pricelist5", _pricelist5},
      {"pricelist6", _pricelist6},
      {"customlist1_description", _customlist1_description},
      {"customlist2_description", _customlist2_description},
      {"customlist3_description", _customlist3_description},
      {"customlist4_description", _customlist4_description},
      {"status", _status},
      {"global_instock", _global_instock},
      {"instock", _instock},
      {"global_stock_available", _global_stock_available},
      {"stock_available", _stock_available},
      {"global_stock_reserved", _global_stock_reserved},
      {"stock_reserved", _stock_reserved},
      {"is_mainunit", _is_mainunit},
      {"global_stock_shortage", _global_stock_shortage},
      {"stock_shortage", _stock_shortage},
      {"global_confirmed_demand", _global_confirmed_demand},
      {"confirmed_demand", _confirmed_demand},
      {"global_stock_unreserved", _global_stock_unreserved},
      {"stock_unreserved", _stock_unreserved},
      {"supplier_stock_onhand", _supplier_stock_onhand},
      {"special_begin", _special_begin},
      {"special_end", _special_end},
      {"special_exc", _special_exc},
      {"special_inc", _special_inc},
      {"special_while_stocklasts", _special_while_stocklasts},
      {"special_active", _special_active},
      {"bom", _bom},
      {"buy_unit_name", _buy_unit_name},
      {"buy_unit_quantity", _buy_unit_quantity},
      {"buy_unit_onhand_global", _buy_unit_onhand_global},
      {"buy_unit_onhand_warehouse", _buy_unit_onhand_warehouse},
      {"show_on_invoicestocklookup", _show_on_invoicestocklookup}
    }
  End Function


  ' ReSharper disable once RedundantAssignment
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

    ' Loads one reader row straight into the backing fields, so no PropertyHasChanged is raised
    ' during the load. colidx maps a column name to its ordinal. A name missing from it leaves
    ' that field at its previous value, so a narrower select fills only part of the record. The
    ' select returns unquoted, upper-case names such as STCODE, while the keys here are lower
    ' case. colidx therefore has to compare case-insensitively or be built from lower-cased names.
    ' it is reused for every column and is read only after a successful lookup.
    Dim it As Integer = Nothing

    ' it starts at 0 and is overwritten by each successful lookup. On a miss the branch is
    ' skipped, so ordinal 0 is never read by mistake.
    If colidx.TryGetValue("stcode", it) Then

      ' A null column has to be caught before the typed getter. It resets the field instead of
      ' leaving the previous value.
      If reader.IsDBNull(it) Then
        _stcode = Nothing
      Else
        _stcode = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("description1", it) Then

      If reader.IsDBNull(it) Then
        _description1 = Nothing
      Else
        _description1 = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("barcode", it) Then

      If reader.IsDBNull(it) Then
        _barcode = Nothing
      Else
        _barcode = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("stockgroup", it) Then

      If reader.IsDBNull(it) Then
        _stockgroup = Nothing
      Else
        _stockgroup = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("stockno", it) Then

      If reader.IsDBNull(it) Then
        _stockno = Nothing
      Else
        ' GetInt32 expects the column as a 32-bit integer. The result widens implicitly into
        ' Integer?.
        _stockno = reader.GetInt32(it)
      End If

    End If

    If colidx.TryGetValue("pr10_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr10_inc = Nothing
      Else
        _pr10_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr10_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr10_exc = Nothing
      Else
        _pr10_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("unit_name", it) Then

      If reader.IsDBNull(it) Then
        _unit_name = Nothing
      Else
        _unit_name = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("unit_quantity", it) Then

      If reader.IsDBNull(it) Then
        ' For a Decimal field, Nothing stores 0. A null unit_quantity cannot be told apart from a
        ' stored zero, and both divide as 1 in TransferFromWarehouseLevel.
        _unit_quantity = Nothing
      Else
        _unit_quantity = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("priceno", it) Then

      If reader.IsDBNull(it) Then
        _priceno = Nothing
      Else
        ' GetInt32 supplies a plain Integer, which widens into the Integer? field, so a non-null
        ' PRICENO always gives a field with a value.
        _priceno = reader.GetInt32(it)
      End If

    End If

    If colidx.TryGetValue("onorder", it) Then

      If reader.IsDBNull(it) Then
        _onorder = Nothing
      Else
        _onorder = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("reorderlevel", it) Then

      If reader.IsDBNull(it) Then
        _reorderlevel = Nothing
      Else
        _reorderlevel = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("stockmargin", it) Then

      If reader.IsDBNull(it) Then
        _stockmargin = Nothing
      Else
        _stockmargin = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("supplierstno", it) Then

      If reader.IsDBNull(it) Then
        _supplierstno = Nothing
      Else
        _supplierstno = reader.GetString(it)
      End If

    End If

    ' SUPPLIERNO comes from STMASTER itself, so it loads even when the CRMASTER join finds no
    ' creditor.
    If colidx.TryGetValue("supplierno", it) Then

      If reader.IsDBNull(it) Then
        _supplierno = Nothing
      Else
        _supplierno = reader.GetInt32(it)
      End If

    End If

    If colidx.TryGetValue("crcode", it) Then

      If reader.IsDBNull(it) Then
        _crcode = Nothing
      Else
        _crcode = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("supplier_nametrading", it) Then

      If reader.IsDBNull(it) Then
        _supplier_nametrading = Nothing
      Else
        _supplier_nametrading = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("isactive", it) Then

      If reader.IsDBNull(it) Then
        _isactive = Nothing
      Else
        ' This and the other flag columns are read with GetBoolean after the null check, so a null
        ' flag stores False through the Nothing branch, never through the getter.
        _isactive = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("pr1_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr1_inc = Nothing
      Else
        _pr1_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr2_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr2_inc = Nothing
      Else
        _pr2_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr3_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr3_inc = Nothing
      Else
        _pr3_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr4_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr4_inc = Nothing
      Else
        _pr4_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr5_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr5_inc = Nothing
      Else
        _pr5_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr6_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr6_inc = Nothing
      Else
        _pr6_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr7_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr7_inc = Nothing
      Else
        _pr7_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr8_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr8_inc = Nothing
      Else
        _pr8_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr9_inc", it) Then

      If reader.IsDBNull(it) Then
        _pr9_inc = Nothing
      Else
        _pr9_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr1_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr1_exc = Nothing
      Else
        _pr1_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr2_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr2_exc = Nothing
      Else
        _pr2_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr3_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr3_exc = Nothing
      Else
        _pr3_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr4_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr4_exc = Nothing
      Else
        _pr4_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr5_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr5_exc = Nothing
      Else
        _pr5_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr6_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr6_exc = Nothing
      Else
        _pr6_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr7_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr7_exc = Nothing
      Else
        _pr7_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr8_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr8_exc = Nothing
      Else
        _pr8_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pr9_exc", it) Then

      If reader.IsDBNull(it) Then
        _pr9_exc = Nothing
      Else
        _pr9_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("stockgroupno", it) Then

      If reader.IsDBNull(it) Then
        _stockgroupno = Nothing
      Else
        _stockgroupno = reader.GetInt32(it)
      End If

    End If

    If colidx.TryGetValue("haspic", it) Then

      If reader.IsDBNull(it) Then
        _haspic = Nothing
      Else
        _haspic = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("is_web", it) Then

      If reader.IsDBNull(it) Then
        _is_web = Nothing
      Else
        _is_web = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("min_eta", it) Then

      If reader.IsDBNull(it) Then
        _min_eta = Nothing
      Else
        ' MIN over no rows is null, so an item without open order lines reaches the Nothing
        ' branch.
        _min_eta = reader.GetDateTime(it)
      End If

    End If

    If colidx.TryGetValue("description2", it) Then

      If reader.IsDBNull(it) Then
        _description2 = Nothing
      Else
        _description2 = reader.GetString(it)
      End If

    End If

    ' The sum in the query is not coalesced, so a null in either term arrives as a null column
    ' here and stores 0.
    If colidx.TryGetValue("available_plus_onorder", it) Then

      If reader.IsDBNull(it) Then
        _available_plus_onorder = Nothing
      Else
        _available_plus_onorder = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("onorder_reserved", it) Then

      If reader.IsDBNull(it) Then
        _onorder_reserved = Nothing
      Else
        _onorder_reserved = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("reserved_total", it) Then

      If reader.IsDBNull(it) Then
        _reserved_total = Nothing
      Else
        _reserved_total = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("pricelist1", it) Then

      If reader.IsDBNull(it) Then
        _pricelist1 = Nothing
      Else
        _pricelist1 = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("pricelist2", it) Then

      If reader.IsDBNull(it) Then
        _pricelist2 = Nothing
      Else
        _pricelist2 = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("pricelist3", it) Then

      If reader.IsDBNull(it) Then
        _pricelist3 = Nothing
      Else
        _pricelist3 = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("pricelist4", it) Then

      If reader.IsDBNull(it) Then
        _pricelist4 = Nothing
      Else
        _pricelist4 = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("pricelist5", it) Then

      If reader.IsDBNull(it) Then
        _pricelist5 = Nothing
      Else
        _pricelist5 = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("pricelist6", it) Then

      If reader.IsDBNull(it) Then
        _pricelist6 = Nothing
      Else
        _pricelist6 = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("customlist1_description", it) Then

      If reader.IsDBNull(it) Then
        _customlist1_description = Nothing
      Else
        _customlist1_description = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("customlist2_description", it) Then

      If reader.IsDBNull(it) Then
        _customlist2_description = Nothing
      Else
        _customlist2_description = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("customlist3_description", it) Then

      If reader.IsDBNull(it) Then
        _customlist3_description = Nothing
      Else
        _customlist3_description = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("customlist4_description", it) Then

      If reader.IsDBNull(it) Then
        _customlist4_description = Nothing
      Else
        _customlist4_description = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("status", it) Then

      If reader.IsDBNull(it) Then
        _status = Nothing
      Else
        _status = reader.GetString(it)
      End If

    End If

    ' global_instock and instock read two different ordinals that hold the same STMASTER.INSTOCK
    ' value, so a null in that column zeroes both.
    If colidx.TryGetValue("global_instock", it) Then

      If reader.IsDBNull(it) Then
        _global_instock = Nothing
      Else
        _global_instock = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("instock", it) Then

      If reader.IsDBNull(it) Then
        _instock = Nothing
      Else
        _instock = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("global_stock_available", it) Then

      If reader.IsDBNull(it) Then
        _global_stock_available = Nothing
      Else
        _global_stock_available = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("stock_available", it) Then

      If reader.IsDBNull(it) Then
        _stock_available = Nothing
      Else
        _stock_available = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("global_stock_reserved", it) Then

      If reader.IsDBNull(it) Then
        _global_stock_reserved = Nothing
      Else
        _global_stock_reserved = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("stock_reserved", it) Then

      If reader.IsDBNull(it) Then
        _stock_reserved = Nothing
      Else
        _stock_reserved = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("is_mainunit", it) Then

      If reader.IsDBNull(it) Then
        _is_mainunit = Nothing
      Else
        ' The query builds this column with iif(...,1,0). A row without a price unit compares a
        ' null PRICENO, which the iif takes as false, so it loads False.
        _is_mainunit = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("global_stock_shortage", it) Then

      If reader.IsDBNull(it) Then
        _global_stock_shortage = Nothing
      Else
        _global_stock_shortage = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("stock_shortage", it) Then

      If reader.IsDBNull(it) Then
        _stock_shortage = Nothing
      Else
        _stock_shortage = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("global_confirmed_demand", it) Then

      If reader.IsDBNull(it) Then
        _global_confirmed_demand = Nothing
      Else
        _global_confirmed_demand = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("confirmed_demand", it) Then

      If reader.IsDBNull(it) Then
        _confirmed_demand = Nothing
      Else
        _confirmed_demand = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("global_stock_unreserved", it) Then

      If reader.IsDBNull(it) Then
        _global_stock_unreserved = Nothing
      Else
        _global_stock_unreserved = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("stock_unreserved", it) Then

      If reader.IsDBNull(it) Then
        _stock_unreserved = Nothing
      Else
        _stock_unreserved = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("supplier_stock_onhand", it) Then

      If reader.IsDBNull(it) Then
        _supplier_stock_onhand = Nothing
      Else
        _supplier_stock_onhand = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("special_begin", it) Then

      If reader.IsDBNull(it) Then
        _special_begin = Nothing
      Else
        ' GetDateTime gives a DateTime that widens into DateTime?, so this field has a value only
        ' when the column was not null.
        _special_begin = reader.GetDateTime(it)
      End If

    End If

    If colidx.TryGetValue("special_end", it) Then

      If reader.IsDBNull(it) Then
        _special_end = Nothing
      Else
        _special_end = reader.GetDateTime(it)
      End If

    End If

    If colidx.TryGetValue("special_exc", it) Then

      If reader.IsDBNull(it) Then
        _special_exc = Nothing
      Else
        _special_exc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("special_inc", it) Then

      If reader.IsDBNull(it) Then
        _special_inc = Nothing
      Else
        _special_inc = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("special_while_stocklasts", it) Then

      If reader.IsDBNull(it) Then
        _special_while_stocklasts = Nothing
      Else
        _special_while_stocklasts = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("special_active", it) Then

      If reader.IsDBNull(it) Then
        _special_active = Nothing
      Else
        _special_active = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("bom", it) Then

      If reader.IsDBNull(it) Then
        _bom = Nothing
      Else
        _bom = reader.GetBoolean(it)
      End If

    End If

    If colidx.TryGetValue("buy_unit_name", it) Then

      If reader.IsDBNull(it) Then
        _buy_unit_name = Nothing
      Else
        _buy_unit_name = reader.GetString(it)
      End If

    End If

    If colidx.TryGetValue("buy_unit_quantity", it) Then

      If reader.IsDBNull(it) Then
        _buy_unit_quantity = Nothing
      Else
        _buy_unit_quantity = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("buy_unit_onhand_global", it) Then

      If reader.IsDBNull(it) Then
        _buy_unit_onhand_global = Nothing
      Else
        ' The select supplies the literal 0 for this column, so a load from the reader always
        ' stores 0 here.
        _buy_unit_onhand_global = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("buy_unit_onhand_warehouse", it) Then

      If reader.IsDBNull(it) Then
        _buy_unit_onhand_warehouse = Nothing
      Else
        _buy_unit_onhand_warehouse = reader.GetDecimal(it)
      End If

    End If

    If colidx.TryGetValue("show_on_invoicestocklookup", it) Then

      If reader.IsDBNull(it) Then
        _show_on_invoicestocklookup = Nothing
      Else
        _show_on_invoicestocklookup = reader.GetBoolean(it)
      End If

    End If

  End Sub


  ''' <summary>
  ''' Each call builds a new XElement from the literal and returns its text, so the string is
  ''' rebuilt every time rather than cached. The select has no WHERE clause and no ORDER BY, so it
  ''' returns every stock item, active or not, in an order the text does not fix.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __SQL_Select_All As String
    Get
      ' One row per stock item and price unit. The LEFT JOIN to STOCK_UNIT_PRICE repeats the
      ' STMASTER columns for every unit of the item. An item with no units still appears once,
      ' with every unit and price column null, and those load as 0 or Nothing. Example: an item
      ' with units of 1, 6 and 12 yields three rows that share stcode, instock and onorder but
      ' differ in unit_quantity, priceno and prices.
      Dim sql As XElement = <sql><![CDATA[SELECT
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,
  STMASTER.BARCODE,
  STGROUPS.DISPLAY_TEXT AS STOCKGROUP,
  STMASTER.STOCKNO,
  STOCK_UNIT_PRICE.PR10_INC,
  STOCK_UNIT_PRICE.PR10_EXC,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_UNIT_PRICE.PRICENO,
  STMASTER.ONORDER,
  STMASTER.REORDERLEVEL,
  STMASTER.INSTOCK - STMASTER.REORDERLEVEL AS STOCKMARGIN,
  STMASTER.SUPPLIERSTNO,
  STMASTER.SUPPLIERNO,
  CRMASTER.CRCODE,   
  CRMASTER.NAMETRADING as supplier_nametrading,
  STMASTER.ISACTIVE,
  STOCK_UNIT_PRICE.PR1_INC,
  STOCK_UNIT_PRICE.PR2_INC,
  STOCK_UNIT_PRICE.PR3_INC,
  STOCK_UNIT_PRICE.PR4_INC,
  STOCK_UNIT_PRICE.PR5_INC,
  STOCK_UNIT_PRICE.PR6_INC,
  STOCK_UNIT_PRICE.PR7_INC,
  STOCK_UNIT_PRICE.PR8_INC,
  STOCK_UNIT_PRICE.PR9_INC,
  STOCK_UNIT_PRICE.PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC,
  STGROUPS.GROUPNO AS stockgroupno,
  STMASTER.HASPIC,
  STMASTER.IS_WEB,
  (SELECT
      Min(ST_ORDER.ESTIMATED_TIME_ARRIVAL) AS min_eta
    FROM
      ST_ORDER
      INNER JOIN ST_ORDER_DETAIL ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
    WHERE
      ST_ORDER.IS_ORDERED = 1 AND
      ST_ORDER.IS_CANCELLED = 0 AND
      ST_ORDER.IS_ARRIVED = 0 AND
      ST_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO AND
      ST_ORDER_DETAIL.QUANTITY > ST_ORDER_DETAIL.QUANTITY_ARRIVED) AS min_eta,
  STMASTER.DESCRIPTION2,
  (STMASTER.STOCK_AVAILABLE + STMASTER.ONORDER) AS available_plus_onorder,
  coalesce(STMASTER.ONORDER_RESERVED,0) as ONORDER_RESERVED,
  (coalesce(STMASTER.STOCK_RESERVED,0)+coalesce(STMASTER.ONORDER_RESERVED,0)) as reserved_total,
  STMASTER.PRICELIST1,
  STMASTER.PRICELIST2,
  STMASTER.PRICELIST3,
  STMASTER.PRICELIST4,
  STMASTER.PRICELIST5,
  STMASTER.PRICELIST6,
  STMASTER_CUSTOM_LIST1.DESCRIPTION AS customlist1_description,
  STMASTER_CUSTOM_LIST2.DESCRIPTION AS customlist2_description,
  STMASTER_CUSTOM_LIST3.DESCRIPTION AS customlist3_description,
  STMASTER_CUSTOM_LIST4.DESCRIPTION AS customlist4_description,
  STOCK_STATUS.NAME AS status,      
  
  STMASTER.INSTOCK as global_INSTOCK,
  STMASTER.INSTOCK as INSTOCK,
  
  STMASTER.STOCK_AVAILABLE as global_STOCK_AVAILABLE,
  STMASTER.STOCK_AVAILABLE as STOCK_AVAILABLE,
  
  STMASTER.STOCK_RESERVED as global_STOCK_RESERVED,
  STMASTER.STOCK_RESERVED as STOCK_RESERVED,
  
  iif(STOCK_UNIT_PRICE.PRICENO = STMASTER.MAIN_UNITNO,1,0) as is_mainunit,
  
  stmaster.stock_shortage as global_stock_shortage,             
  stmaster.stock_shortage as stock_shortage,              
  
  stmaster.confirmed_demand as global_confirmed_demand,                                                        
  stmaster.confirmed_demand as confirmed_demand,             
  
  coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0) as global_STOCK_UNRESERVED,
  coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0) as STOCK_UNRESERVED,
  
  STOCK_SUPPLIER.STOCK_ONHAND as supplier_stock_onhand,
  STOCK_UNIT_PRICE.SPECIAL_BEGIN,
  STOCK_UNIT_PRICE.SPECIAL_END,
  STOCK_UNIT_PRICE.SPECIAL_EXC,
  STOCK_UNIT_PRICE.SPECIAL_INC,    
  STOCK_UNIT_PRICE.special_while_stocklasts,
  iif(CURRENT_DATE >= STOCK_UNIT_PRICE.SPECIAL_begin AND CURRENT_DATE <= STOCK_UNIT_PRICE.SPECIAL_END,1,0) as SPECIAL_ACTIVE,
  stmaster.bom,
  unitbuy.UNIT_NAME as buy_unit_name,
  unitbuy.UNIT_QUANTITY as buy_unit_quantity,
  0 as buy_unit_onhand_global,
  0 as buy_unit_onhand_warehouse,
  STOCK_UNIT_PRICE.VISIBLE_SALES as show_on_invoicestocklookup
FROM  
  STMASTER
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STOCK_UNIT_PRICE as unitbuy ON unitbuy.priceno = STMASTER.BUYING_UNITNO
  LEFT JOIN STMASTER_CUSTOM_LIST1 ON STMASTER.CUSTOM_LIST1NO = STMASTER_CUSTOM_LIST1.CUSTOMLIST1NO
  LEFT JOIN STMASTER_CUSTOM_LIST2 ON STMASTER.CUSTOM_LIST2NO = STMASTER_CUSTOM_LIST2.CUSTOMLIST2NO
  LEFT JOIN STMASTER_CUSTOM_LIST3 ON STMASTER.CUSTOM_LIST3NO = STMASTER_CUSTOM_LIST3.CUSTOMLIST3NO
  LEFT JOIN STMASTER_CUSTOM_LIST4 ON STMASTER.CUSTOM_LIST4NO = STMASTER_CUSTOM_LIST4.CUSTOMLIST4NO
  LEFT JOIN STOCK_STATUS ON STOCK_STATUS.STOCKSTATUSNO = STMASTER.STATUSNO
  left join STOCK_SUPPLIER on stock_supplier.stockno = stmaster.stockno and STOCK_SUPPLIER.SUPPLIERNO=STMASTER.SUPPLIERNO
]]></sql>
      ' The query sits in an XML literal with a CDATA section, so comparison operators such as >=
      ' and > need no escaping. Value returns the text without the surrounding element.
      Return sql.Value
    End Get
  End Property


  ''' <summary>
  ''' Any total taken from this value counts unit rows, not stock items. An item with three price
  ''' units adds 3, and an item with none adds 1.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __SQL_Count_All As String
    Get
      ' Wraps the complete select text as a derived table. The count is therefore of rows, one per
      ' stock item and price unit, not of stock items. Any change to the select in
      ' __SQL_Select_All has to be repeated here, or the count stops matching the rows that select
      ' returns.
      Dim sql As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,
  STMASTER.BARCODE,
  STGROUPS.DISPLAY_TEXT AS STOCKGROUP,
  STMASTER.STOCKNO,
  STOCK_UNIT_PRICE.PR10_INC,
  STOCK_UNIT_PRICE.PR10_EXC,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_UNIT_PRICE.PRICENO,
  STMASTER.ONORDER,
  STMASTER.REORDERLEVEL,
  STMASTER.INSTOCK - STMASTER.REORDERLEVEL AS STOCKMARGIN,
  STMASTER.SUPPLIERSTNO,
  STMASTER.SUPPLIERNO,
  CRMASTER.CRCODE,   
  CRMASTER.NAMETRADING as supplier_nametrading,
  STMASTER.ISACTIVE,
  STOCK_UNIT_PRICE.PR1_INC,
  STOCK_UNIT_PRICE.PR2_INC,
  STOCK_UNIT_PRICE.PR3_INC,
  STOCK_UNIT_PRICE.PR4_INC,
  STOCK_UNIT_PRICE.PR5_INC,
  STOCK_UNIT_PRICE.PR6_INC,
  STOCK_UNIT_PRICE.PR7_INC,
  STOCK_UNIT_PRICE.PR8_INC,
  STOCK_UNIT_PRICE.PR9_INC,
  STOCK_UNIT_PRICE.PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC,
  STGROUPS.GROUPNO AS stockgroupno,
  STMASTER.HASPIC,
  STMASTER.IS_WEB,
  (SELECT
      Min(ST_ORDER.ESTIMATED_TIME_ARRIVAL) AS min_eta
    FROM
      ST_ORDER
      INNER JOIN ST_ORDER_DETAIL ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
    WHERE
      ST_ORDER.IS_ORDERED = 1 AND
      ST_ORDER.IS_CANCELLED = 0 AND
      ST_ORDER.IS_ARRIVED = 0 AND
      ST_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO AND
      ST_ORDER_DETAIL.QUANTITY > ST_ORDER_DETAIL.QUANTITY_ARRIVED) AS min_eta,
  STMASTER.DESCRIPTION2,
  (STMASTER.STOCK_AVAILABLE + STMASTER.ONORDER) AS available_plus_onorder,
  coalesce(STMASTER.ONORDER_RESERVED,0) as ONORDER_RESERVED,
  (coalesce(STMASTER.STOCK_RESERVED,0)+coalesce(STMASTER.ONORDER_RESERVED,0)) as reserved_total,
  STMASTER.PRICELIST1,
  STMASTER.PRICELIST2,
  STMASTER.PRICELIST3,
  STMASTER.PRICELIST4,
  STMASTER.PRICELIST5,
  STMASTER.PRICELIST6,
  STMASTER_CUSTOM_LIST1.DESCRIPTION AS customlist1_description,
  STMASTER_CUSTOM_LIST2.DESCRIPTION AS customlist2_description,
  STMASTER_CUSTOM_LIST3.DESCRIPTION AS customlist3_description,
  STMASTER_CUSTOM_LIST4.DESCRIPTION AS customlist4_description,
  STOCK_STATUS.NAME AS status,      
  
  STMASTER.INSTOCK as global_INSTOCK,
  STMASTER.INSTOCK as INSTOCK,
  
  STMASTER.STOCK_AVAILABLE as global_STOCK_AVAILABLE,
  STMASTER.STOCK_AVAILABLE as STOCK_AVAILABLE,
  
  STMASTER.STOCK_RESERVED as global_STOCK_RESERVED,
  STMASTER.STOCK_RESERVED as STOCK_RESERVED,
  
  iif(STOCK_UNIT_PRICE.PRICENO = STMASTER.MAIN_UNITNO,1,0) as is_mainunit,
  
  stmaster.stock_shortage as global_stock_shortage,             
  stmaster.stock_shortage as stock_shortage,              
  
  stmaster.confirmed_demand as global_confirmed_demand,                                                        
  stmaster.confirmed_demand as confirmed_demand,             
  
  coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0) as global_STOCK_UNRESERVED,
  coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0) as STOCK_UNRESERVED,
  
  STOCK_SUPPLIER.STOCK_ONHAND as supplier_stock_onhand,
  STOCK_UNIT_PRICE.SPECIAL_BEGIN,
  STOCK_UNIT_PRICE.SPECIAL_END,
  STOCK_UNIT_PRICE.SPECIAL_EXC,
  STOCK_UNIT_PRICE.SPECIAL_INC,    
  STOCK_UNIT_PRICE.special_while_stocklasts,
  iif(CURRENT_DATE >= STOCK_UNIT_PRICE.SPECIAL_begin AND CURRENT_DATE <= STOCK_UNIT_PRICE.SPECIAL_END,1,0) as SPECIAL_ACTIVE,
  stmaster.bom,
  unitbuy.UNIT_NAME as buy_unit_name,
  unitbuy.UNIT_QUANTITY as buy_unit_quantity,
  0 as buy_unit_onhand_global,
  0 as buy_unit_onhand_warehouse,
  STOCK_UNIT_PRICE.VISIBLE_SALES as show_on_invoicestocklookup
FROM  
  STMASTER
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STOCK_UNIT_PRICE as unitbuy ON unitbuy.priceno = STMASTER.BUYING_UNITNO
  LEFT JOIN STMASTER_CUSTOM_LIST1 ON STMASTER.CUSTOM_LIST1NO = STMASTER_CUSTOM_LIST1.CUSTOMLIST1NO
  LEFT JOIN STMASTER_CUSTOM_LIST2 ON STMASTER.CUSTOM_LIST2NO = STMASTER_CUSTOM_LIST2.CUSTOMLIST2NO
  LEFT JOIN STMASTER_CUSTOM_LIST3 ON STMASTER.CUSTOM_LIST3NO = STMASTER_CUSTOM_LIST3.CUSTOMLIST3NO
  LEFT JOIN STMASTER_CUSTOM_LIST4 ON STMASTER.CUSTOM_LIST4NO = STMASTER_CUSTOM_LIST4.CUSTOMLIST4NO
  LEFT JOIN STOCK_STATUS ON STOCK_STATUS.STOCKSTATUSNO = STMASTER.STATUSNO
  left join STOCK_SUPPLIER on stock_supplier.stockno = stmaster.stockno and STOCK_SUPPLIER.SUPPLIERNO=STMASTER.SUPPLIERNO
)]]></sql>
      ' This text is a separate copy of the select in __SQL_Select_All. Editing one leaves the
      ' other as it was.
      Return sql.Value
    End Get
  End Property


End Class
End Namespace
