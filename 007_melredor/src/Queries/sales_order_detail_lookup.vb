Option Strict Off
Imports System.Runtime.Serialization


#Region "Generated Code, do not edit, changes will not be preserved"
Namespace Queries
Public Class sales_order_detail_lookup
  Inherits DDBaseGeneric(Of sales_order_detail_lookup)
#Region "Constructors"

#End Region
#Region "Framework Properties"
  Private _salesorderdetailno As Int32?
  Private _salesorderno As Int32?
  Private _dbcode As String
  Private _customer_name As String
  Private _rep_empcode As String
  Private _can_be_fulfilled As Boolean
  Private _salesorderstatusno As Int32?
  Private _status As String
  Private _customerno As Int32?
  Private _orderdate As DateTime?
  Private _contact_name As String
  Private _repno As Int32?
  Private _is_cancelled As Boolean
  Private _is_complete As Boolean
  Private _followupdate As DateTime?
  Private _estimated_time_arrival As DateTime?
  Private _customer_orderno As String
  Private _contact_number As String
  Private _contact_email As String
  Private _is_confirmed As Boolean
  Private _lookupcode As String
  Private _quantity As Decimal
  Private _quantity_in_unit As Decimal
  Private _description As String
  Private _description_long As String
  Private _note As String
  Private _quantity_allocated As Decimal
  Private _quantity_cancelled As Decimal
  Private _quantity_invoiced As Decimal
  Private _quantity_packed As Decimal
  Private _qty_left_to_invoice As Decimal
  Private _unitprice_exc As Decimal
  Private _unitprice_inc As Decimal
  Private _discount_perc As Decimal
  Private _left_to_invoice_amount_excl As Decimal
  Private _avecopr As Decimal
  Private _instock As Decimal
  Private _supplistprice As Decimal
  Private _stock_reserved As Decimal
  Private _stock_available As Decimal
  Private _onorder_available As Decimal
  Private _stockno As Int32?
  Private _onorder As Decimal
  Private _stcode As String
  Private _diffsohminorderqty As Decimal
  Private _unit_name As String
  Private _unit_quantity As Decimal
  Private _purchase_order_min_eta As DateTime?
  Private _supplier_main As String
  Private _available_plus_onorder As Decimal
  Private _quantity_onorder_allocated As Decimal
  Private _combined_allocation As Decimal
  Private _qty_shortfall As Decimal
  Private _is_deposit_paid As Boolean
  Private _so_note As String
  Private _so_internal_note As String
  Private _stockstatusdescr As String
  Private _projectno As Int32?
  Private _project_name As String
  Private _addresstypeno As Int32?
  Private _adresstype As String
  Private _town As String
  Private _suburb As String
  Private _province As String
  Private _countryname As String
  Private _last_grvno As Int32?
  Private _last_wtono As Int32?
  Private _selected As Boolean
  Private _status2 As String
  Private _sending_warehouseno As Int32?
  Private _sending_warehouse_name As String
  Private _packing_warehouse_name As String
  Private _branch_name As String
  Private _wh_quantity_on_hand As Decimal
  Private _wh_quantity_on_order As Decimal
  Private _wh_quantity_reserved As Decimal
  Private _wh_quantity_available As Decimal
  Private _is_discontinued As Boolean
  Private _costprice As Decimal
  Private _costprice_ext As Decimal
  Private _avgcost_ext As Decimal
  Private _bom As Boolean
  Private _componentof As String
  Private _is_component As Boolean
  Private _weight As Decimal
  Private _weight_ext As Decimal
  Private _linetotal_exc As Decimal
  Private _linetotal_inc As Decimal
  Private _associated_prodruns As String
  Private _associated_prodruns_qtysum As Decimal
  Private _global_qty_shortfall As Decimal
  Private _first_invoice_date As DateTime?
  Private _currency_roe_default As Decimal

  <DataMember()> Public Overridable Property salesorderdetailno As Int32?
    Get
      Return _salesorderdetailno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _salesorderdetailno.HasValue Then changed = True
      ElseIf Not value.Equals(_salesorderdetailno) Then
        changed = True
      End If
      If changed Then
        _salesorderdetailno = value
        PropertyHasChanged("salesorderdetailno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property salesorderno As Int32?
    Get
      Return _salesorderno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _salesorderno.HasValue Then changed = True
      ElseIf Not value.Equals(_salesorderno) Then
        changed = True
      End If
      If changed Then
        _salesorderno = value
        PropertyHasChanged("salesorderno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property dbcode As String
    Get
      Return _dbcode
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _dbcode IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_dbcode) Then
        changed = True
      End If
      If changed Then
        _dbcode = value
        PropertyHasChanged("dbcode")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property customer_name As String
    Get
      Return _customer_name
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _customer_name IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_customer_name) Then
        changed = True
      End If
      If changed Then
        _customer_name = value
        PropertyHasChanged("customer_name")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property rep_empcode As String
    Get
      Return _rep_empcode
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _rep_empcode IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_rep_empcode) Then
        changed = True
      End If
      If changed Then
        _rep_empcode = value
        PropertyHasChanged("rep_empcode")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property can_be_fulfilled As Boolean
    Get
      Return _can_be_fulfilled
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _can_be_fulfilled <> value Then changed = True
      If changed Then
        _can_be_fulfilled = value
        PropertyHasChanged("can_be_fulfilled")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property salesorderstatusno As Int32?
    Get
      Return _salesorderstatusno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _salesorderstatusno.HasValue Then changed = True
      ElseIf Not value.Equals(_salesorderstatusno) Then
        changed = True
      End If
      If changed Then
        _salesorderstatusno = value
        PropertyHasChanged("salesorderstatusno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property status As String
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

  <DataMember()> Public Overridable Property customerno As Int32?
    Get
      Return _customerno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _customerno.HasValue Then changed = True
      ElseIf Not value.Equals(_customerno) Then
        changed = True
      End If
      If changed Then
        _customerno = value
        PropertyHasChanged("customerno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property orderdate As DateTime?
    Get
      Return _orderdate
    End Get
    Set(value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _orderdate.HasValue Then changed = True
      ElseIf Not value.Equals(_orderdate) Then
        changed = True
      End If
      If changed Then
        _orderdate = value
        PropertyHasChanged("orderdate")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property contact_name As String
    Get
      Return _contact_name
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _contact_name IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_contact_name) Then
        changed = True
      End If
      If changed Then
        _contact_name = value
        PropertyHasChanged("contact_name")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property repno As Int32?
    Get
      Return _repno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _repno.HasValue Then changed = True
      ElseIf Not value.Equals(_repno) Then
        changed = True
      End If
      If changed Then
        _repno = value
        PropertyHasChanged("repno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property is_cancelled As Boolean
    Get
      Return _is_cancelled
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _is_cancelled <> value Then changed = True
      If changed Then
        _is_cancelled = value
        PropertyHasChanged("is_cancelled")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property is_complete As Boolean
    Get
      Return _is_complete
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _is_complete <> value Then changed = True
      If changed Then
        _is_complete = value
        PropertyHasChanged("is_complete")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property followupdate As DateTime?
    Get
      Return _followupdate
    End Get
    Set(value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _followupdate.HasValue Then changed = True
      ElseIf Not value.Equals(_followupdate) Then
        changed = True
      End If
      If changed Then
        _followupdate = value
        PropertyHasChanged("followupdate")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property estimated_time_arrival As DateTime?
    Get
      Return _estimated_time_arrival
    End Get
    Set(value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _estimated_time_arrival.HasValue Then changed = True
      ElseIf Not value.Equals(_estimated_time_arrival) Then
        changed = True
      End If
      If changed Then
        _estimated_time_arrival = value
        PropertyHasChanged("estimated_time_arrival")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property customer_orderno As String
    Get
      Return _customer_orderno
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _customer_orderno IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_customer_orderno) Then
        changed = True
      End If
      If changed Then
        _customer_orderno = value
        PropertyHasChanged("customer_orderno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property contact_number As String
    Get
      Return _contact_number
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _contact_number IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_contact_number) Then
        changed = True
      End If
      If changed Then
        _contact_number = value
        PropertyHasChanged("contact_number")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property contact_email As String
    Get
      Return _contact_email
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _contact_email IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_contact_email) Then
        changed = True
      End If
      If changed Then
        _contact_email = value
        PropertyHasChanged("contact_email")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property is_confirmed As Boolean
    Get
      Return _is_confirmed
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _is_confirmed <> value Then changed = True
      If changed Then
        _is_confirmed = value
        PropertyHasChanged("is_confirmed")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property lookupcode As String
    Get
      Return _lookupcode
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _lookupcode IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_lookupcode) Then
        changed = True
      End If
      If changed Then
        _lookupcode = value
        PropertyHasChanged("lookupcode")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property quantity As Decimal
    Get
      Return _quantity
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _quantity <> value Then changed = True
      If changed Then
        _quantity = value
        PropertyHasChanged("quantity")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property quantity_in_unit As Decimal
    Get
      Return _quantity_in_unit
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _quantity_in_unit <> value Then changed = True
      If changed Then
        _quantity_in_unit = value
        PropertyHasChanged("quantity_in_unit")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property description As String
    Get
      Return _description
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _description IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_description) Then
        changed = True
      End If
      If changed Then
        _description = value
        PropertyHasChanged("description")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property description_long As String
    Get
      Return _description_long
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _description_long IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_description_long) Then
        changed = True
      End If
      If changed Then
        _description_long = value
        PropertyHasChanged("description_long")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property note As String
    Get
      Return _note
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _note IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_note) Then
        changed = True
      End If
      If changed Then
        _note = value
        PropertyHasChanged("note")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property quantity_allocated As Decimal
    Get
      Return _quantity_allocated
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _quantity_allocated <> value Then changed = True
      If changed Then
        _quantity_allocated = value
        PropertyHasChanged("quantity_allocated")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property quantity_cancelled As Decimal
    Get
      Return _quantity_cancelled
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _quantity_cancelled <> value Then changed = True
      If changed Then
        _quantity_cancelled = value
        PropertyHasChanged("quantity_cancelled")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property quantity_invoiced As Decimal
    Get
      Return _quantity_invoiced
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _quantity_invoiced <> value Then changed = True
      If changed Then
        _quantity_invoiced = value
        PropertyHasChanged("quantity_invoiced")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property quantity_packed As Decimal
    Get
      Return _quantity_packed
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _quantity_packed <> value Then changed = True
      If changed Then
        _quantity_packed = value
        PropertyHasChanged("quantity_packed")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property qty_left_to_invoice As Decimal
    Get
      Return _qty_left_to_invoice
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _qty_left_to_invoice <> value Then changed = True
      If changed Then
        _qty_left_to_invoice = value
        PropertyHasChanged("qty_left_to_invoice")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property unitprice_exc As Decimal
    Get
      Return _unitprice_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _unitprice_exc <> value Then changed = True
      If changed Then
        _unitprice_exc = value
        PropertyHasChanged("unitprice_exc")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property unitprice_inc As Decimal
    Get
      Return _unitprice_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _unitprice_inc <> value Then changed = True
      If changed Then
        _unitprice_inc = value
        PropertyHasChanged("unitprice_inc")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property discount_perc As Decimal
    Get
      Return _discount_perc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _discount_perc <> value Then changed = True
      If changed Then
        _discount_perc = value
        PropertyHasChanged("discount_perc")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property left_to_invoice_amount_excl As Decimal
    Get
      Return _left_to_invoice_amount_excl
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _left_to_invoice_amount_excl <> value Then changed = True
      If changed Then
        _left_to_invoice_amount_excl = value
        PropertyHasChanged("left_to_invoice_amount_excl")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property avecopr As Decimal
    Get
      Return _avecopr
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _avecopr <> value Then changed = True
      If changed Then
        _avecopr = value
        PropertyHasChanged("avecopr")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property instock As Decimal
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

  <DataMember()> Public Overridable Property supplistprice As Decimal
    Get
      Return _supplistprice
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _supplistprice <> value Then changed = True
      If changed Then
        _supplistprice = value
        PropertyHasChanged("supplistprice")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property stock_reserved As Decimal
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

  <DataMember()> Public Overridable Property stock_available As Decimal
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

  <DataMember()> Public Overridable Property onorder_available As Decimal
    Get
      Return _onorder_available
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _onorder_available <> value Then changed = True
      If changed Then
        _onorder_available = value
        PropertyHasChanged("onorder_available")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property stockno As Int32?
    Get
      Return _stockno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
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

  <DataMember()> Public Overridable Property onorder As Decimal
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

  <DataMember()> Public Overridable Property stcode As String
    Get
      Return _stcode
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _stcode IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_stcode) Then
        changed = True
      End If
      If changed Then
        _stcode = value
        PropertyHasChanged("stcode")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property diffsohminorderqty As Decimal
    Get
      Return _diffsohminorderqty
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _diffsohminorderqty <> value Then changed = True
      If changed Then
        _diffsohminorderqty = value
        PropertyHasChanged("diffsohminorderqty")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property unit_name As String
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

  <DataMember()> Public Overridable Property unit_quantity As Decimal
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

  <DataMember()> Public Overridable Property purchase_order_min_eta As DateTime?
    Get
      Return _purchase_order_min_eta
    End Get
    Set(value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _purchase_order_min_eta.HasValue Then changed = True
      ElseIf Not value.Equals(_purchase_order_min_eta) Then
        changed = True
      End If
      If changed Then
        _purchase_order_min_eta = value
        PropertyHasChanged("purchase_order_min_eta")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property supplier_main As String
    Get
      Return _supplier_main
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _supplier_main IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_supplier_main) Then
        changed = True
      End If
      If changed Then
        _supplier_main = value
        PropertyHasChanged("supplier_main")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property available_plus_onorder As Decimal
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

  <DataMember()> Public Overridable Property quantity_onorder_allocated As Decimal
    Get
      Return _quantity_onorder_allocated
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _quantity_onorder_allocated <> value Then changed = True
      If changed Then
        _quantity_onorder_allocated = value
        PropertyHasChanged("quantity_onorder_allocated")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property combined_allocation As Decimal
    Get
      Return _combined_allocation
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _combined_allocation <> value Then changed = True
      If changed Then
        _combined_allocation = value
        PropertyHasChanged("combined_allocation")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property qty_shortfall As Decimal
    Get
      Return _qty_shortfall
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _qty_shortfall <> value Then changed = True
      If changed Then
        _qty_shortfall = value
        PropertyHasChanged("qty_shortfall")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property is_deposit_paid As Boolean
    Get
      Return _is_deposit_paid
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _is_deposit_paid <> value Then changed = True
      If changed Then
        _is_deposit_paid = value
        PropertyHasChanged("is_deposit_paid")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property so_note As String
    Get
      Return _so_note
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _so_note IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_so_note) Then
        changed = True
      End If
      If changed Then
        _so_note = value
        PropertyHasChanged("so_note")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property so_internal_note As String
    Get
      Return _so_internal_note
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _so_internal_note IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_so_internal_note) Then
        changed = True
      End If
      If changed Then
        _so_internal_note = value
        PropertyHasChanged("so_internal_note")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property stockstatusdescr As String
    Get
      Return _stockstatusdescr
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _stockstatusdescr IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_stockstatusdescr) Then
        changed = True
      End If
      If changed Then
        _stockstatusdescr = value
        PropertyHasChanged("stockstatusdescr")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property projectno As Int32?
    Get
      Return _projectno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _projectno.HasValue Then changed = True
      ElseIf Not value.Equals(_projectno) Then
        changed = True
      End If
      If changed Then
        _projectno = value
        PropertyHasChanged("projectno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property project_name As String
    Get
      Return _project_name
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _project_name IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_project_name) Then
        changed = True
      End If
      If changed Then
        _project_name = value
        PropertyHasChanged("project_name")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property addresstypeno As Int32?
    Get
      Return _addresstypeno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _addresstypeno.HasValue Then changed = True
      ElseIf Not value.Equals(_addresstypeno) Then
        changed = True
      End If
      If changed Then
        _addresstypeno = value
        PropertyHasChanged("addresstypeno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property adresstype As String
    Get
      Return _adresstype
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _adresstype IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_adresstype) Then
        changed = True
      End If
      If changed Then
        _adresstype = value
        PropertyHasChanged("adresstype")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property town As String
    Get
      Return _town
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _town IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_town) Then
        changed = True
      End If
      If changed Then
        _town = value
        PropertyHasChanged("town")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property suburb As String
    Get
      Return _suburb
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _suburb IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_suburb) Then
        changed = True
      End If
      If changed Then
        _suburb = value
        PropertyHasChanged("suburb")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property province As String
    Get
      Return _province
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _province IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_province) Then
        changed = True
      End If
      If changed Then
        _province = value
        PropertyHasChanged("province")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property countryname As String
    Get
      Return _countryname
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _countryname IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_countryname) Then
        changed = True
      End If
      If changed Then
        _countryname = value
        PropertyHasChanged("countryname")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property last_grvno As Int32?
    Get
      Return _last_grvno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _last_grvno.HasValue Then changed = True
      ElseIf Not value.Equals(_last_grvno) Then
        changed = True
      End If
      If changed Then
        _last_grvno = value
        PropertyHasChanged("last_grvno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property last_wtono As Int32?
    Get
      Return _last_wtono
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _last_wtono.HasValue Then changed = True
      ElseIf Not value.Equals(_last_wtono) Then
        changed = True
      End If
      If changed Then
        _last_wtono = value
        PropertyHasChanged("last_wtono")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property selected As Boolean
    Get
      Return _selected
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _selected <> value Then changed = True
      If changed Then
        _selected = value
        PropertyHasChanged("selected")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property status2 As String
    Get
      Return _status2
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _status2 IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_status2) Then
        changed = True
      End If
      If changed Then
        _status2 = value
        PropertyHasChanged("status2")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property sending_warehouseno As Int32?
    Get
      Return _sending_warehouseno
    End Get
    Set(value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _sending_warehouseno.HasValue Then changed = True
      ElseIf Not value.Equals(_sending_warehouseno) Then
        changed = True
      End If
      If changed Then
        _sending_warehouseno = value
        PropertyHasChanged("sending_warehouseno")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property sending_warehouse_name As String
    Get
      Return _sending_warehouse_name
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _sending_warehouse_name IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_sending_warehouse_name) Then
        changed = True
      End If
      If changed Then
        _sending_warehouse_name = value
        PropertyHasChanged("sending_warehouse_name")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property packing_warehouse_name As String
    Get
      Return _packing_warehouse_name
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _packing_warehouse_name IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_packing_warehouse_name) Then
        changed = True
      End If
      If changed Then
        _packing_warehouse_name = value
        PropertyHasChanged("packing_warehouse_name")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property branch_name As String
    Get
      Return _branch_name
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _branch_name IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_branch_name) Then
        changed = True
      End If
      If changed Then
        _branch_name = value
        PropertyHasChanged("branch_name")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property wh_quantity_on_hand As Decimal
    Get
      Return _wh_quantity_on_hand
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _wh_quantity_on_hand <> value Then changed = True
      If changed Then
        _wh_quantity_on_hand = value
        PropertyHasChanged("wh_quantity_on_hand")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property wh_quantity_on_order As Decimal
    Get
      Return _wh_quantity_on_order
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _wh_quantity_on_order <> value Then changed = True
      If changed Then
        _wh_quantity_on_order = value
        PropertyHasChanged("wh_quantity_on_order")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property wh_quantity_reserved As Decimal
    Get
      Return _wh_quantity_reserved
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _wh_quantity_reserved <> value Then changed = True
      If changed Then
        _wh_quantity_reserved = value
        PropertyHasChanged("wh_quantity_reserved")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property wh_quantity_available As Decimal
    Get
      Return _wh_quantity_available
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _wh_quantity_available <> value Then changed = True
      If changed Then
        _wh_quantity_available = value
        PropertyHasChanged("wh_quantity_available")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property is_discontinued As Boolean
    Get
      Return _is_discontinued
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _is_discontinued <> value Then changed = True
      If changed Then
        _is_discontinued = value
        PropertyHasChanged("is_discontinued")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property costprice As Decimal
    Get
      Return _costprice
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _costprice <> value Then changed = True
      If changed Then
        _costprice = value
        PropertyHasChanged("costprice")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property costprice_ext As Decimal
    Get
      Return _costprice_ext
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _costprice_ext <> value Then changed = True
      If changed Then
        _costprice_ext = value
        PropertyHasChanged("costprice_ext")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property avgcost_ext As Decimal
    Get
      Return _avgcost_ext
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _avgcost_ext <> value Then changed = True
      If changed Then
        _avgcost_ext = value
        PropertyHasChanged("avgcost_ext")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property bom As Boolean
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

  <DataMember()> Public Overridable Property componentof As String
    Get
      Return _componentof
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _componentof IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_componentof) Then
        changed = True
      End If
      If changed Then
        _componentof = value
        PropertyHasChanged("componentof")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property is_component As Boolean
    Get
      Return _is_component
    End Get
    Set(value As Boolean)
      Dim changed As Boolean = False
      If _is_component <> value Then changed = True
      If changed Then
        _is_component = value
        PropertyHasChanged("is_component")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property weight As Decimal
    Get
      Return _weight
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _weight <> value Then changed = True
      If changed Then
        _weight = value
        PropertyHasChanged("weight")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property weight_ext As Decimal
    Get
      Return _weight_ext
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _weight_ext <> value Then changed = True
      If changed Then
        _weight_ext = value
        PropertyHasChanged("weight_ext")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property linetotal_exc As Decimal
    Get
      Return _linetotal_exc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _linetotal_exc <> value Then changed = True
      If changed Then
        _linetotal_exc = value
        PropertyHasChanged("linetotal_exc")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property linetotal_inc As Decimal
    Get
      Return _linetotal_inc
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _linetotal_inc <> value Then changed = True
      If changed Then
        _linetotal_inc = value
        PropertyHasChanged("linetotal_inc")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property associated_prodruns As String
    Get
      Return _associated_prodruns
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _associated_prodruns IsNot Nothing Then changed = True
      ElseIf Not value.Equals(_associated_prodruns) Then
        changed = True
      End If
      If changed Then
        _associated_prodruns = value
        PropertyHasChanged("associated_prodruns")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property associated_prodruns_qtysum As Decimal
    Get
      Return _associated_prodruns_qtysum
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _associated_prodruns_qtysum <> value Then changed = True
      If changed Then
        _associated_prodruns_qtysum = value
        PropertyHasChanged("associated_prodruns_qtysum")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property global_qty_shortfall As Decimal
    Get
      Return _global_qty_shortfall
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _global_qty_shortfall <> value Then changed = True
      If changed Then
        _global_qty_shortfall = value
        PropertyHasChanged("global_qty_shortfall")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property first_invoice_date As DateTime?
    Get
      Return _first_invoice_date
    End Get
    Set(value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _first_invoice_date.HasValue Then changed = True
      ElseIf Not value.Equals(_first_invoice_date) Then
        changed = True
      End If
      If changed Then
        _first_invoice_date = value
        PropertyHasChanged("first_invoice_date")
      End If
    End Set
  End Property

  <DataMember()> Public Overridable Property currency_roe_default As Decimal
    Get
      Return _currency_roe_default
    End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _currency_roe_default <> value Then changed = True
      If changed Then
        _currency_roe_default = value
        PropertyHasChanged("currency_roe_default")
      End If
    End Set
  End Property
#End Region
#Region "Framework DDL"

  ''' <summary>
  ''' Dictionary containing the name of the table field and the .NET data type
  ''' Used by the _FromDictionary to populate the entity
  ''' </summary>
  ''' <returns></returns>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim fields As New Dictionary(Of String, Type)(93)
    fields("salesorderdetailno") = GetType(Int32?)
    fields("salesorderno") = GetType(Int32?)
    fields("dbcode") = GetType(String)
    fields("customer_name") = GetType(String)
    fields("rep_empcode") = GetType(String)
    fields("can_be_fulfilled") = GetType(Boolean)
    fields("salesorderstatusno") = GetType(Int32?)
    fields("status") = GetType(String)
    fields("customerno") = GetType(Int32?)
    fields("orderdate") = GetType(DateTime?)
    fields("contact_name") = GetType(String)
    fields("repno") = GetType(Int32?)
    fields("is_cancelled") = GetType(Boolean)
    fields("is_complete") = GetType(Boolean)
    fields("followupdate") = GetType(DateTime?)
    fields("estimated_time_arrival") = GetType(DateTime?)
    fields("customer_orderno") = GetType(String)
    fields("contact_number") = GetType(String)
    fields("contact_email") = GetType(String)
    fields("is_confirmed") = GetType(Boolean)
    fields("lookupcode") = GetType(String)
    fields("quantity") = GetType(Decimal)
    fields("quantity_in_unit") = GetType(Decimal)
    fields("description") = GetType(String)
    fields("description_long") = GetType(String)
    fields("note") = GetType(String)
    fields("quantity_allocated") = GetType(Decimal)
    fields("quantity_cancelled") = GetType(Decimal)
    fields("quantity_invoiced") = GetType(Decimal)
    fields("quantity_packed") = GetType(Decimal)
    fields("qty_left_to_invoice") = GetType(Decimal)
    fields("unitprice_exc") = GetType(Decimal)
    fields("unitprice_inc") = GetType(Decimal)
    fields("discount_perc") = GetType(Decimal)
    fields("left_to_invoice_amount_excl") = GetType(Decimal)
    fields("avecopr") = GetType(Decimal)
    fields("instock") = GetType(Decimal)
    fields("supplistprice") = GetType(Decimal)
    fields("stock_reserved") = GetType(Decimal)
    fields("stock_available") = GetType(Decimal)
    fields("onorder_available") = GetType(Decimal)
    fields("stockno") = GetType(Int32?)
    fields("onorder") = GetType(Decimal)
    fields("stcode") = GetType(String)
    fields("diffsohminorderqty") = GetType(Decimal)
    fields("unit_name") = GetType(String)
    fields("unit_quantity") = GetType(Decimal)
    fields("purchase_order_min_eta") = GetType(DateTime?)
    fields("supplier_main") = GetType(String)
    fields("available_plus_onorder") = GetType(Decimal)
    fields("quantity_onorder_allocated") = GetType(Decimal)
    fields("combined_allocation") = GetType(Decimal)
    fields("qty_shortfall") = GetType(Decimal)
    fields("is_deposit_paid") = GetType(Boolean)
    fields("so_note") = GetType(String)
    fields("so_internal_note") = GetType(String)
    fields("stockstatusdescr") = GetType(String)
    fields("projectno") = GetType(Int32?)
    fields("project_name") = GetType(String)
    fields("addresstypeno") = GetType(Int32?)
    fields("adresstype") = GetType(String)
    fields("town") = GetType(String)
    fields("suburb") = GetType(String)
    fields("province") = GetType(String)
    fields("countryname") = GetType(String)
    fields("last_grvno") = GetType(Int32?)
    fields("last_wtono") = GetType(Int32?)
    fields("selected") = GetType(Boolean)
    fields("status2") = GetType(String)
    fields("sending_warehouseno") = GetType(Int32?)
    fields("sending_warehouse_name") = GetType(String)
    fields("packing_warehouse_name") = GetType(String)
    fields("branch_name") = GetType(String)
    fields("wh_quantity_on_hand") = GetType(Decimal)
    fields("wh_quantity_on_order") = GetType(Decimal)
    fields("wh_quantity_reserved") = GetType(Decimal)
    fields("wh_quantity_available") = GetType(Decimal)
    fields("is_discontinued") = GetType(Boolean)
    fields("costprice") = GetType(Decimal)
    fields("costprice_ext") = GetType(Decimal)
    fields("avgcost_ext") = GetType(Decimal)
    fields("bom") = GetType(Boolean)
    fields("componentof") = GetType(String)
    fields("is_component") = GetType(Boolean)
    fields("weight") = GetType(Decimal)
    fields("weight_ext") = GetType(Decimal)
    fields("linetotal_exc") = GetType(Decimal)
    fields("linetotal_inc") = GetType(Decimal)
    fields("associated_prodruns") = GetType(String)
    fields("associated_prodruns_qtysum") = GetType(Decimal)
    fields("global_qty_shortfall") = GetType(Decimal)
    fields("first_invoice_date") = GetType(DateTime?)
    fields("currency_roe_default") = GetType(Decimal)
    Return fields
  End Function
#End Region
#Region "Table Mapping"

#End Region
#Region "Properties"

  Public ReadOnly Property PackingNeeded As Boolean
    Get
      Return quantity_allocated <> quantity_packed
    End Get
  End Property

  Public ReadOnly Property LeftToInvoice_WeightExt As Decimal
    Get
      Return qty_left_to_invoice * weight
    End Get
  End Property

  ''' <summary>
  ''' Combination of available stock (stock_reserved) and associated production runs (salesorder).
  ''' Only applies to BOM type SOs
  ''' </summary>
  ''' <returns></returns>
  Public ReadOnly Property ManufacturingShortage As Decimal
    Get
      If bom = True Then
        Return global_qty_shortfall - associated_prodruns_qtysum
      Else
        Return 0
      End If
    End Get
  End Property
#Region "Price Calculations"
  Public ReadOnly Property CostpriceCurrency As Decimal
    Get
      Dim cp As Decimal = costprice
      If currency_roe_default <> 0 Then cp = costprice / currency_roe_default
      Return cp
    End Get
  End Property
  Public Property Markup As Decimal
    Get
      Dim costprice_curr = CostpriceCurrency 'account for currency in costprice
      Dim total_cost As Decimal = AppCore.Utils.SmartRound(costprice_curr * quantity_in_unit, 2)
      Dim total_profit As Decimal = linetotal_exc - total_cost
      Dim markup_value As Decimal
      If total_cost = 0 Then Return 100
      markup_value = AppCore.Utils.SmartRound(total_profit / total_cost * 100, 2)
      Return markup_value
    End Get
    Set(value As Decimal)
      Dim costprice_curr = CostpriceCurrency
      Dim new_unitprice As Decimal = costprice_curr * (value + 100) / 100
      new_unitprice = AppCore.Utils.SmartRound(new_unitprice, 2)
      unitprice_exc = new_unitprice
    End Set
  End Property
  Public Property Margin As Decimal
    Get
      Return Utils.MarkupToMargin(Markup)
    End Get
    Set(value As Decimal)
      Markup = Utils.MarginToMarkup(value)
    End Set
  End Property
#End Region
  Public ReadOnly Property LongDescriptionTrimmed As String
    Get
      If String.IsNullOrEmpty(description_long) Then Return Nothing
      Return description_long.Trim()
    End Get
  End Property
#End Region
#Region "Public stuff"
  <IgnoreDataMember()> Public ReadOnly Property __qhash As String
    Get
      Return "61eed8cb2ad700211d5360262042ab222534d015"
    End Get
  End Property
  <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
    Get
      Return Nothing
    End Get
  End Property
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
  ''' Fill the current entity from a dictionary containing the field name as the key
  ''' </summary>
  ''' <param name="dict"></param>
  Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    Dim v As Object = Nothing
    If dict.TryGetValue("salesorderdetailno", v) Then
      If v Is DBNull.Value Then
        _salesorderdetailno = Nothing
      Else
        _salesorderdetailno = v
      End If
    End If
    If dict.TryGetValue("salesorderno", v) Then
      If v Is DBNull.Value Then
        _salesorderno = Nothing
      Else
        _salesorderno = v
      End If
    End If
    If dict.TryGetValue("dbcode", v) Then
      If v Is DBNull.Value Then
        _dbcode = Nothing
      Else
        _dbcode = v
      End If
    End If
    If dict.TryGetValue("customer_name", v) Then
      If v Is DBNull.Value Then
        _customer_name = Nothing
      Else
        _customer_name = v
      End If
    End If
    If dict.TryGetValue("rep_empcode", v) Then
      If v Is DBNull.Value Then
        _rep_empcode = Nothing
      Else
        _rep_empcode = v
      End If
    End If
    If dict.TryGetValue("can_be_fulfilled", v) Then
      If v Is DBNull.Value Then
        _can_be_fulfilled = False
      Else
        _can_be_fulfilled = v
      End If
    End If
    If dict.TryGetValue("salesorderstatusno", v) Then
      If v Is DBNull.Value Then
        _salesorderstatusno = Nothing
      Else
        _salesorderstatusno = v
      End If
    End If
    If dict.TryGetValue("status", v) Then
      If v Is DBNull.Value Then
        _status = Nothing
      Else
        _status = v
      End If
    End If
    If dict.TryGetValue("customerno", v) Then
      If v Is DBNull.Value Then
        _customerno = Nothing
      Else
        _customerno = v
      End If
    End If
    If dict.TryGetValue("orderdate", v) Then
      If v Is DBNull.Value Then
        _orderdate = Nothing
      Else
        _orderdate = v
      End If
    End If
    If dict.TryGetValue("contact_name", v) Then
      If v Is DBNull.Value Then
        _contact_name = Nothing
      Else
        _contact_name = v
      End If
    End If
    If dict.TryGetValue("repno", v) Then
      If v Is DBNull.Value Then
        _repno = Nothing
      Else
        _repno = v
      End If
    End If
    If dict.TryGetValue("is_cancelled", v) Then
      If v Is DBNull.Value Then
        _is_cancelled = False
      Else
        _is_cancelled = v
      End If
    End If
    If dict.TryGetValue("is_complete", v) Then
      If v Is DBNull.Value Then
        _is_complete = False
      Else
        _is_complete = v
      End If
    End If
    If dict.TryGetValue("followupdate", v) Then
      If v Is DBNull.Value Then
        _followupdate = Nothing
      Else
        _followupdate = v
      End If
    End If
    If dict.TryGetValue("estimated_time_arrival", v) Then
      If v Is DBNull.Value Then
        _estimated_time_arrival = Nothing
      Else
        _estimated_time_arrival = v
      End If
    End If
    If dict.TryGetValue("customer_orderno", v) Then
      If v Is DBNull.Value Then
        _customer_orderno = Nothing
      Else
        _customer_orderno = v
      End If
    End If
    If dict.TryGetValue("contact_number", v) Then
      If v Is DBNull.Value Then
        _contact_number = Nothing
      Else
        _contact_number = v
      End If
    End If
    If dict.TryGetValue("contact_email", v) Then
      If v Is DBNull.Value Then
        _contact_email = Nothing
      Else
        _contact_email = v
      End If
    End If
    If dict.TryGetValue("is_confirmed", v) Then
      If v Is DBNull.Value Then
        _is_confirmed = False
      Else
        _is_confirmed = v
      End If
    End If
    If dict.TryGetValue("lookupcode", v) Then
      If v Is DBNull.Value Then
        _lookupcode = Nothing
      Else
        _lookupcode = v
      End If
    End If
    If dict.TryGetValue("quantity", v) Then
      If v Is DBNull.Value Then
        _quantity = Nothing
      Else
        _quantity = v
      End If
    End If
    If dict.TryGetValue("quantity_in_unit", v) Then
      If v Is DBNull.Value Then
        _quantity_in_unit = Nothing
      Else
        _quantity_in_unit = v
      End If
    End If
    If dict.TryGetValue("description", v) Then
      If v Is DBNull.Value Then
        _description = Nothing
      Else
        _description = v
      End If
    End If
    If dict.TryGetValue("description_long", v) Then
      If v Is DBNull.Value Then
        _description_long = Nothing
      Else
        _description_long = v
      End If
    End If
    If dict.TryGetValue("note", v) Then
      If v Is DBNull.Value Then
        _note = Nothing
      Else
        _note = v
      End If
    End If
    If dict.TryGetValue("quantity_allocated", v) Then
      If v Is DBNull.Value Then
        _quantity_allocated = Nothing
      Else
        _quantity_allocated = v
      End If
    End If
    If dict.TryGetValue("quantity_cancelled", v) Then
      If v Is DBNull.Value Then
        _quantity_cancelled = Nothing
      Else
        _quantity_cancelled = v
      End If
    End If
    If dict.TryGetValue("quantity_invoiced", v) Then
      If v Is DBNull.Value Then
        _quantity_invoiced = Nothing
      Else
        _quantity_invoiced = v
      End If
    End If
    If dict.TryGetValue("quantity_packed", v) Then
      If v Is DBNull.Value Then
        _quantity_packed = Nothing
      Else
        _quantity_packed = v
      End If
    End If
    If dict.TryGetValue("qty_left_to_invoice", v) Then
      If v Is DBNull.Value Then
        _qty_left_to_invoice = Nothing
      Else
        _qty_left_to_invoice = v
      End If
    End If
    If dict.TryGetValue("unitprice_exc", v) Then
      If v Is DBNull.Value Then
        _unitprice_exc = Nothing
      Else
        _unitprice_exc = v
      End If
    End If
    If dict.TryGetValue("unitprice_inc", v) Then
      If v Is DBNull.Value Then
        _unitprice_inc = Nothing
      Else
        _unitprice_inc = v
      End If
    End If
    If dict.TryGetValue("discount_perc", v) Then
      If v Is DBNull.Value Then
        _discount_perc = Nothing
      Else
        _discount_perc = v
      End If
    End If
    If dict.TryGetValue("left_to_invoice_amount_excl", v) Then
      If v Is DBNull.Value Then
        _left_to_invoice_amount_excl = Nothing
      Else
        _left_to_invoice_amount_excl = v
      End If
    End If
    If dict.TryGetValue("avecopr", v) Then
      If v Is DBNull.Value Then
        _avecopr = Nothing
      Else
        _avecopr = v
      End If
    End If
    If dict.TryGetValue("instock", v) Then
      If v Is DBNull.Value Then
        _instock = Nothing
      Else
        _instock = v
      End If
    End If
    If dict.TryGetValue("supplistprice", v) Then
      If v Is DBNull.Value Then
        _supplistprice = Nothing
      Else
        _supplistprice = v
      End If
    End If
    If dict.TryGetValue("stock_reserved", v) Then
      If v Is DBNull.Value Then
        _stock_reserved = Nothing
      Else
        _stock_reserved = v
      End If
    End If
    If dict.TryGetValue("stock_available", v) Then
      If v Is DBNull.Value Then
        _stock_available = Nothing
      Else
        _stock_available = v
      End If
    End If
    If dict.TryGetValue("onorder_available", v) Then
      If v Is DBNull.Value Then
        _onorder_available = Nothing
      Else
        _onorder_available = v
      End If
    End If
    If dict.TryGetValue("stockno", v) Then
      If v Is DBNull.Value Then
        _stockno = Nothing
      Else
        _stockno = v
      End If
    End If
    If dict.TryGetValue("onorder", v) Then
      If v Is DBNull.Value Then
        _onorder = Nothing
      Else
        _onorder = v
      End If
    End If
    If dict.TryGetValue("stcode", v) Then
      If v Is DBNull.Value Then
        _stcode = Nothing
      Else
        _stcode = v
      End If
    End If
    If dict.TryGetValue("diffsohminorderqty", v) Then
      If v Is DBNull.Value Then
        _diffsohminorderqty = Nothing
      Else
        _diffsohminorderqty = v
      End If
    End If
    If dict.TryGetValue("unit_name", v) Then
      If v Is DBNull.Value Then
        _unit_name = Nothing
      Else
        _unit_name = v
      End If
    End If
    If dict.TryGetValue("unit_quantity", v) Then
      If v Is DBNull.Value Then
        _unit_quantity = Nothing
      Else
        _unit_quantity = v
      End If
    End If
    If dict.TryGetValue("purchase_order_min_eta", v) Then
      If v Is DBNull.Value Then
        _purchase_order_min_eta = Nothing
      Else
        _purchase_order_min_eta = v
      End If
    End If
    If dict.TryGetValue("supplier_main", v) Then
      If v Is DBNull.Value Then
        _supplier_main = Nothing
      Else
        _supplier_main = v
      End If
    End If
    If dict.TryGetValue("available_plus_onorder", v) Then
      If v Is DBNull.Value Then
        _available_plus_onorder = Nothing
      Else
        _available_plus_onorder = v
      End If
    End If
    If dict.TryGetValue("quantity_onorder_allocated", v) Then
      If v Is DBNull.Value Then
        _quantity_onorder_allocated = Nothing
      Else
        _quantity_onorder_allocated = v
      End If
    End If
    If dict.TryGetValue("combined_allocation", v) Then
      If v Is DBNull.Value Then
        _combined_allocation = Nothing
      Else
        _combined_allocation = v
      End If
    End If
    If dict.TryGetValue("qty_shortfall", v) Then
      If v Is DBNull.Value Then
        _qty_shortfall = Nothing
      Else
        _qty_shortfall = v
      End If
    End If
    If dict.TryGetValue("is_deposit_paid", v) Then
      If v Is DBNull.Value Then
        _is_deposit_paid = False
      Else
        _is_deposit_paid = v
      End If
    End If
    If dict.TryGetValue("so_note", v) Then
      If v Is DBNull.Value Then
        _so_note = Nothing
      Else
        _so_note = v
      End If
    End If
    If dict.TryGetValue("so_internal_note", v) Then
      If v Is DBNull.Value Then
        _so_internal_note = Nothing
      Else
        _so_internal_note = v
      End If
    End If
    If dict.TryGetValue("stockstatusdescr", v) Then
      If v Is DBNull.Value Then
        _stockstatusdescr = Nothing
      Else
        _stockstatusdescr = v
      End If
    End If
    If dict.TryGetValue("projectno", v) Then
      If v Is DBNull.Value Then
        _projectno = Nothing
      Else
        _projectno = v
      End If
    End If
    If dict.TryGetValue("project_name", v) Then
      If v Is DBNull.Value Then
        _project_name = Nothing
      Else
        _project_name = v
      End If
    End If
    If dict.TryGetValue("addresstypeno", v) Then
      If v Is DBNull.Value Then
        _addresstypeno = Nothing
      Else
        _addresstypeno = v
      End If
    End If
    If dict.TryGetValue("adresstype", v) Then
      If v Is DBNull.Value Then
        _adresstype = Nothing
      Else
        _adresstype = v
      End If
    End If
    If dict.TryGetValue("town", v) Then
      If v Is DBNull.Value Then
        _town = Nothing
      Else
        _town = v
      End If
    End If
    If dict.TryGetValue("suburb", v) Then
      If v Is DBNull.Value Then
        _suburb = Nothing
      Else
        _suburb = v
      End If
    End If
    If dict.TryGetValue("province", v) Then
      If v Is DBNull.Value Then
        _province = Nothing
      Else
        _province = v
      End If
    End If
    If dict.TryGetValue("countryname", v) Then
      If v Is DBNull.Value Then
        _countryname = Nothing
      Else
        _countryname = v
      End If
    End If
    If dict.TryGetValue("last_grvno", v) Then
      If v Is DBNull.Value Then
        _last_grvno = Nothing
      Else
        _last_grvno = v
      End If
    End If
    If dict.TryGetValue("last_wtono", v) Then
      If v Is DBNull.Value Then
        _last_wtono = Nothing
      Else
        _last_wtono = v
      End If
    End If
    If dict.TryGetValue("selected", v) Then
      If v Is DBNull.Value Then
        _selected = False
      Else
        _selected = v
      End If
    End If
    If dict.TryGetValue("status2", v) Then
      If v Is DBNull.Value Then
        _status2 = Nothing
      Else
        _status2 = v
      End If
    End If
    If dict.TryGetValue("sending_warehouseno", v) Then
      If v Is DBNull.Value Then
        _sending_warehouseno = Nothing
      Else
        _sending_warehouseno = v
      End If
    End If
    If dict.TryGetValue("sending_warehouse_name", v) Then
      If v Is DBNull.Value Then
        _sending_warehouse_name = Nothing
      Else
        _sending_warehouse_name = v
      End If
    End If
    If dict.TryGetValue("packing_warehouse_name", v) Then
      If v Is DBNull.Value Then
        _packing_warehouse_name = Nothing
      Else
        _packing_warehouse_name = v
      End If
    End If
    If dict.TryGetValue("branch_name", v) Then
      If v Is DBNull.Value Then
        _branch_name = Nothing
      Else
        _branch_name = v
      End If
    End If
    If dict.TryGetValue("wh_quantity_on_hand", v) Then
      If v Is DBNull.Value Then
        _wh_quantity_on_hand = Nothing
      Else
        _wh_quantity_on_hand = v
      End If
    End If
    If dict.TryGetValue("wh_quantity_on_order", v) Then
      If v Is DBNull.Value Then
        _wh_quantity_on_order = Nothing
      Else
        _wh_quantity_on_order = v
      End If
    End If
    If dict.TryGetValue("wh_quantity_reserved", v) Then
      If v Is DBNull.Value Then
        _wh_quantity_reserved = Nothing
      Else
        _wh_quantity_reserved = v
      End If
    End If
    If dict.TryGetValue("wh_quantity_available", v) Then
      If v Is DBNull.Value Then
        _wh_quantity_available = Nothing
      Else
        _wh_quantity_available = v
      End If
    End If
    If dict.TryGetValue("is_discontinued", v) Then
      If v Is DBNull.Value Then
        _is_discontinued = False
      Else
        _is_discontinued = v
      End If
    End If
    If dict.TryGetValue("costprice", v) Then
      If v Is DBNull.Value Then
        _costprice = Nothing
      Else
        _costprice = v
      End If
    End If
    If dict.TryGetValue("costprice_ext", v) Then
      If v Is DBNull.Value Then
        _costprice_ext = Nothing
      Else
        _costprice_ext = v
      End If
    End If
    If dict.TryGetValue("avgcost_ext", v) Then
      If v Is DBNull.Value Then
        _avgcost_ext = Nothing
      Else
        _avgcost_ext = v
      End If
    End If
    If dict.TryGetValue("bom", v) Then
      If v Is DBNull.Value Then
        _bom = False
      Else
        _bom = v
      End If
    End If
    If dict.TryGetValue("componentof", v) Then
      If v Is DBNull.Value Then
        _componentof = Nothing
      Else
        _componentof = v
      End If
    End If
    If dict.TryGetValue("is_component", v) Then
      If v Is DBNull.Value Then
        _is_component = False
      Else
        _is_component = v
      End If
    End If
    If dict.TryGetValue("weight", v) Then
      If v Is DBNull.Value Then
        _weight = Nothing
      Else
        _weight = v
      End If
    End If
    If dict.TryGetValue("weight_ext", v) Then
      If v Is DBNull.Value Then
        _weight_ext = Nothing
      Else
        _weight_ext = v
      End If
    End If
    If dict.TryGetValue("linetotal_exc", v) Then
      If v Is DBNull.Value Then
        _linetotal_exc = Nothing
      Else
        _linetotal_exc = v
      End If
    End If
    If dict.TryGetValue("linetotal_inc", v) Then
      If v Is DBNull.Value Then
        _linetotal_inc = Nothing
      Else
        _linetotal_inc = v
      End If
    End If
    If dict.TryGetValue("associated_prodruns", v) Then
      If v Is DBNull.Value Then
        _associated_prodruns = Nothing
      Else
        _associated_prodruns = v
      End If
    End If
    If dict.TryGetValue("associated_prodruns_qtysum", v) Then
      If v Is DBNull.Value Then
        _associated_prodruns_qtysum = Nothing
      Else
        _associated_prodruns_qtysum = v
      End If
    End If
    If dict.TryGetValue("global_qty_shortfall", v) Then
      If v Is DBNull.Value Then
        _global_qty_shortfall = Nothing
      Else
        _global_qty_shortfall = v
      End If
    End If
    If dict.TryGetValue("first_invoice_date", v) Then
      If v Is DBNull.Value Then
        _first_invoice_date = Nothing
      Else
        _first_invoice_date = v
      End If
    End If
    If dict.TryGetValue("currency_roe_default", v) Then
      If v Is DBNull.Value Then
        _currency_roe_default = Nothing
      Else
        _currency_roe_default = v
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns a ditionary containing the field name and value.
  ''' Used in the Save() Function (Not called directly)
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(93)
    dict("salesorderdetailno") = _salesorderdetailno
    dict("salesorderno") = _salesorderno
    dict("dbcode") = _dbcode
    dict("customer_name") = _customer_name
    dict("rep_empcode") = _rep_empcode
    dict("can_be_fulfilled") = _can_be_fulfilled
    dict("salesorderstatusno") = _salesorderstatusno
    dict("status") = _status
    dict("customerno") = _customerno
    dict("orderdate") = _orderdate
    dict("contact_name") = _contact_name
    dict("repno") = _repno
    dict("is_cancelled") = _is_cancelled
    dict("is_complete") = _is_complete
    dict("followupdate") = _followupdate
    dict("estimated_time_arrival") = _estimated_time_arrival
    dict("customer_orderno") = _customer_orderno
    dict("contact_number") = _contact_number
    dict("contact_email") = _contact_email
    dict("is_confirmed") = _is_confirmed
    dict("lookupcode") = _lookupcode
    dict("quantity") = _quantity
    dict("quantity_in_unit") = _quantity_in_unit
    dict("description") = _description
    dict("description_long") = _description_long
    dict("note") = _note
    dict("quantity_allocated") = _quantity_allocated
    dict("quantity_cancelled") = _quantity_cancelled
    dict("quantity_invoiced") = _quantity_invoiced
    dict("quantity_packed") = _quantity_packed
    dict("qty_left_to_invoice") = _qty_left_to_invoice
    dict("unitprice_exc") = _unitprice_exc
    dict("unitprice_inc") = _unitprice_inc
    dict("discount_perc") = _discount_perc
    dict("left_to_invoice_amount_excl") = _left_to_invoice_amount_excl
    dict("avecopr") = _avecopr
    dict("instock") = _instock
    dict("supplistprice") = _supplistprice
    dict("stock_reserved") = _stock_reserved
    dict("stock_available") = _stock_available
    dict("onorder_available") = _onorder_available
    dict("stockno") = _stockno
    dict("onorder") = _onorder
    dict("stcode") = _stcode
    dict("diffsohminorderqty") = _diffsohminorderqty
    dict("unit_name") = _unit_name
    dict("unit_quantity") = _unit_quantity
    dict("purchase_order_min_eta") = _purchase_order_min_eta
    dict("supplier_main") = _supplier_main
    dict("available_plus_onorder") = _available_plus_onorder
    dict("quantity_onorder_allocated") = _quantity_onorder_allocated
    dict("combined_allocation") = _combined_allocation
    dict("qty_shortfall") = _qty_shortfall
    dict("is_deposit_paid") = _is_deposit_paid
    dict("so_note") = _so_note
    dict("so_internal_note") = _so_internal_note
    dict("stockstatusdescr") = _stockstatusdescr
    dict("projectno") = _projectno
    dict("project_name") = _project_name
    dict("addresstypeno") = _addresstypeno
    dict("adresstype") = _adresstype
    dict("town") = _town
    dict("suburb") = _suburb
    dict("province") = _province
    dict("countryname") = _countryname
    dict("last_grvno") = _last_grvno
    dict("last_wtono") = _last_wtono
    dict("selected") = _selected
    dict("status2") = _status2
    dict("sending_warehouseno") = _sending_warehouseno
    dict("sending_warehouse_name") = _sending_warehouse_name
    dict("packing_warehouse_name") = _packing_warehouse_name
    dict("branch_name") = _branch_name
    dict("wh_quantity_on_hand") = _wh_quantity_on_hand
    dict("wh_quantity_on_order") = _wh_quantity_on_order
    dict("wh_quantity_reserved") = _wh_quantity_reserved
    dict("wh_quantity_available") = _wh_quantity_available
    dict("is_discontinued") = _is_discontinued
    dict("costprice") = _costprice
    dict("costprice_ext") = _costprice_ext
    dict("avgcost_ext") = _avgcost_ext
    dict("bom") = _bom
    dict("componentof") = _componentof
    dict("is_component") = _is_component
    dict("weight") = _weight
    dict("weight_ext") = _weight_ext
    dict("linetotal_exc") = _linetotal_exc
    dict("linetotal_inc") = _linetotal_inc
    dict("associated_prodruns") = _associated_prodruns
    dict("associated_prodruns_qtysum") = _associated_prodruns_qtysum
    dict("global_qty_shortfall") = _global_qty_shortfall
    dict("first_invoice_date") = _first_invoice_date
    dict("currency_roe_default") = _currency_roe_default
    Return dict

  End Function

  ''' <summary>
  ''' Given a column index dictionary, set all fields for the
  ''' current entity
  ''' </summary>
  ''' <param name="reader"></param>
  ''' <param name="colidx"></param>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("salesorderdetailno", i) Then
      If reader.IsDBNull(i) Then
        _salesorderdetailno = Nothing
      Else
        _salesorderdetailno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("salesorderno", i) Then
      If reader.IsDBNull(i) Then
        _salesorderno = Nothing
      Else
        _salesorderno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("dbcode", i) Then
      If reader.IsDBNull(i) Then
        _dbcode = Nothing
      Else
        _dbcode = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("customer_name", i) Then
      If reader.IsDBNull(i) Then
        _customer_name = Nothing
      Else
        _customer_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("rep_empcode", i) Then
      If reader.IsDBNull(i) Then
        _rep_empcode = Nothing
      Else
        _rep_empcode = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("can_be_fulfilled", i) Then
      If reader.IsDBNull(i) Then
        _can_be_fulfilled = False
      Else
        _can_be_fulfilled = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("salesorderstatusno", i) Then
      If reader.IsDBNull(i) Then
        _salesorderstatusno = Nothing
      Else
        _salesorderstatusno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("status", i) Then
      If reader.IsDBNull(i) Then
        _status = Nothing
      Else
        _status = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("customerno", i) Then
      If reader.IsDBNull(i) Then
        _customerno = Nothing
      Else
        _customerno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("orderdate", i) Then
      If reader.IsDBNull(i) Then
        _orderdate = Nothing
      Else
        _orderdate = reader.GetDateTime(i)
      End If
    End If
    If colidx.TryGetValue("contact_name", i) Then
      If reader.IsDBNull(i) Then
        _contact_name = Nothing
      Else
        _contact_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("repno", i) Then
      If reader.IsDBNull(i) Then
        _repno = Nothing
      Else
        _repno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("is_cancelled", i) Then
      If reader.IsDBNull(i) Then
        _is_cancelled = False
      Else
        _is_cancelled = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("is_complete", i) Then
      If reader.IsDBNull(i) Then
        _is_complete = False
      Else
        _is_complete = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("followupdate", i) Then
      If reader.IsDBNull(i) Then
        _followupdate = Nothing
      Else
        _followupdate = reader.GetDateTime(i)
      End If
    End If
    If colidx.TryGetValue("estimated_time_arrival", i) Then
      If reader.IsDBNull(i) Then
        _estimated_time_arrival = Nothing
      Else
        _estimated_time_arrival = reader.GetDateTime(i)
      End If
    End If
    If colidx.TryGetValue("customer_orderno", i) Then
      If reader.IsDBNull(i) Then
        _customer_orderno = Nothing
      Else
        _customer_orderno = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("contact_number", i) Then
      If reader.IsDBNull(i) Then
        _contact_number = Nothing
      Else
        _contact_number = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("contact_email", i) Then
      If reader.IsDBNull(i) Then
        _contact_email = Nothing
      Else
        _contact_email = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("is_confirmed", i) Then
      If reader.IsDBNull(i) Then
        _is_confirmed = False
      Else
        _is_confirmed = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("lookupcode", i) Then
      If reader.IsDBNull(i) Then
        _lookupcode = Nothing
      Else
        _lookupcode = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("quantity", i) Then
      If reader.IsDBNull(i) Then
        _quantity = Nothing
      Else
        _quantity = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("quantity_in_unit", i) Then
      If reader.IsDBNull(i) Then
        _quantity_in_unit = Nothing
      Else
        _quantity_in_unit = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("description", i) Then
      If reader.IsDBNull(i) Then
        _description = Nothing
      Else
        _description = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("description_long", i) Then
      If reader.IsDBNull(i) Then
        _description_long = Nothing
      Else
        _description_long = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("note", i) Then
      If reader.IsDBNull(i) Then
        _note = Nothing
      Else
        _note = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("quantity_allocated", i) Then
      If reader.IsDBNull(i) Then
        _quantity_allocated = Nothing
      Else
        _quantity_allocated = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("quantity_cancelled", i) Then
      If reader.IsDBNull(i) Then
        _quantity_cancelled = Nothing
      Else
        _quantity_cancelled = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("quantity_invoiced", i) Then
      If reader.IsDBNull(i) Then
        _quantity_invoiced = Nothing
      Else
        _quantity_invoiced = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("quantity_packed", i) Then
      If reader.IsDBNull(i) Then
        _quantity_packed = Nothing
      Else
        _quantity_packed = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("qty_left_to_invoice", i) Then
      If reader.IsDBNull(i) Then
        _qty_left_to_invoice = Nothing
      Else
        _qty_left_to_invoice = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("unitprice_exc", i) Then
      If reader.IsDBNull(i) Then
        _unitprice_exc = Nothing
      Else
        _unitprice_exc = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("unitprice_inc", i) Then
      If reader.IsDBNull(i) Then
        _unitprice_inc = Nothing
      Else
        _unitprice_inc = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("discount_perc", i) Then
      If reader.IsDBNull(i) Then
        _discount_perc = Nothing
      Else
        _discount_perc = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("left_to_invoice_amount_excl", i) Then
      If reader.IsDBNull(i) Then
        _left_to_invoice_amount_excl = Nothing
      Else
        _left_to_invoice_amount_excl = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("avecopr", i) Then
      If reader.IsDBNull(i) Then
        _avecopr = Nothing
      Else
        _avecopr = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("instock", i) Then
      If reader.IsDBNull(i) Then
        _instock = Nothing
      Else
        _instock = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("supplistprice", i) Then
      If reader.IsDBNull(i) Then
        _supplistprice = Nothing
      Else
        _supplistprice = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("stock_reserved", i) Then
      If reader.IsDBNull(i) Then
        _stock_reserved = Nothing
      Else
        _stock_reserved = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("stock_available", i) Then
      If reader.IsDBNull(i) Then
        _stock_available = Nothing
      Else
        _stock_available = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("onorder_available", i) Then
      If reader.IsDBNull(i) Then
        _onorder_available = Nothing
      Else
        _onorder_available = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("stockno", i) Then
      If reader.IsDBNull(i) Then
        _stockno = Nothing
      Else
        _stockno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("onorder", i) Then
      If reader.IsDBNull(i) Then
        _onorder = Nothing
      Else
        _onorder = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("stcode", i) Then
      If reader.IsDBNull(i) Then
        _stcode = Nothing
      Else
        _stcode = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("diffsohminorderqty", i) Then
      If reader.IsDBNull(i) Then
        _diffsohminorderqty = Nothing
      Else
        _diffsohminorderqty = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("unit_name", i) Then
      If reader.IsDBNull(i) Then
        _unit_name = Nothing
      Else
        _unit_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("unit_quantity", i) Then
      If reader.IsDBNull(i) Then
        _unit_quantity = Nothing
      Else
        _unit_quantity = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("purchase_order_min_eta", i) Then
      If reader.IsDBNull(i) Then
        _purchase_order_min_eta = Nothing
      Else
        _purchase_order_min_eta = reader.GetDateTime(i)
      End If
    End If
    If colidx.TryGetValue("supplier_main", i) Then
      If reader.IsDBNull(i) Then
        _supplier_main = Nothing
      Else
        _supplier_main = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("available_plus_onorder", i) Then
      If reader.IsDBNull(i) Then
        _available_plus_onorder = Nothing
      Else
        _available_plus_onorder = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("quantity_onorder_allocated", i) Then
      If reader.IsDBNull(i) Then
        _quantity_onorder_allocated = Nothing
      Else
        _quantity_onorder_allocated = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("combined_allocation", i) Then
      If reader.IsDBNull(i) Then
        _combined_allocation = Nothing
      Else
        _combined_allocation = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("qty_shortfall", i) Then
      If reader.IsDBNull(i) Then
        _qty_shortfall = Nothing
      Else
        _qty_shortfall = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("is_deposit_paid", i) Then
      If reader.IsDBNull(i) Then
        _is_deposit_paid = False
      Else
        _is_deposit_paid = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("so_note", i) Then
      If reader.IsDBNull(i) Then
        _so_note = Nothing
      Else
        _so_note = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("so_internal_note", i) Then
      If reader.IsDBNull(i) Then
        _so_internal_note = Nothing
      Else
        _so_internal_note = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("stockstatusdescr", i) Then
      If reader.IsDBNull(i) Then
        _stockstatusdescr = Nothing
      Else
        _stockstatusdescr = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("projectno", i) Then
      If reader.IsDBNull(i) Then
        _projectno = Nothing
      Else
        _projectno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("project_name", i) Then
      If reader.IsDBNull(i) Then
        _project_name = Nothing
      Else
        _project_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("addresstypeno", i) Then
      If reader.IsDBNull(i) Then
        _addresstypeno = Nothing
      Else
        _addresstypeno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("adresstype", i) Then
      If reader.IsDBNull(i) Then
        _adresstype = Nothing
      Else
        _adresstype = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("town", i) Then
      If reader.IsDBNull(i) Then
        _town = Nothing
      Else
        _town = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("suburb", i) Then
      If reader.IsDBNull(i) Then
        _suburb = Nothing
      Else
        _suburb = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("province", i) Then
      If reader.IsDBNull(i) Then
        _province = Nothing
      Else
        _province = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("countryname", i) Then
      If reader.IsDBNull(i) Then
        _countryname = Nothing
      Else
        _countryname = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("last_grvno", i) Then
      If reader.IsDBNull(i) Then
        _last_grvno = Nothing
      Else
        _last_grvno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("last_wtono", i) Then
      If reader.IsDBNull(i) Then
        _last_wtono = Nothing
      Else
        _last_wtono = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("selected", i) Then
      If reader.IsDBNull(i) Then
        _selected = False
      Else
        _selected = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("status2", i) Then
      If reader.IsDBNull(i) Then
        _status2 = Nothing
      Else
        _status2 = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("sending_warehouseno", i) Then
      If reader.IsDBNull(i) Then
        _sending_warehouseno = Nothing
      Else
        _sending_warehouseno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("sending_warehouse_name", i) Then
      If reader.IsDBNull(i) Then
        _sending_warehouse_name = Nothing
      Else
        _sending_warehouse_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("packing_warehouse_name", i) Then
      If reader.IsDBNull(i) Then
        _packing_warehouse_name = Nothing
      Else
        _packing_warehouse_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("branch_name", i) Then
      If reader.IsDBNull(i) Then
        _branch_name = Nothing
      Else
        _branch_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("wh_quantity_on_hand", i) Then
      If reader.IsDBNull(i) Then
        _wh_quantity_on_hand = Nothing
      Else
        _wh_quantity_on_hand = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("wh_quantity_on_order", i) Then
      If reader.IsDBNull(i) Then
        _wh_quantity_on_order = Nothing
      Else
        _wh_quantity_on_order = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("wh_quantity_reserved", i) Then
      If reader.IsDBNull(i) Then
        _wh_quantity_reserved = Nothing
      Else
        _wh_quantity_reserved = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("wh_quantity_available", i) Then
      If reader.IsDBNull(i) Then
        _wh_quantity_available = Nothing
      Else
        _wh_quantity_available = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("is_discontinued", i) Then
      If reader.IsDBNull(i) Then
        _is_discontinued = False
      Else
        _is_discontinued = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("costprice", i) Then
      If reader.IsDBNull(i) Then
        _costprice = Nothing
      Else
        _costprice = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("costprice_ext", i) Then
      If reader.IsDBNull(i) Then
        _costprice_ext = Nothing
      Else
        _costprice_ext = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("avgcost_ext", i) Then
      If reader.IsDBNull(i) Then
        _avgcost_ext = Nothing
      Else
        _avgcost_ext = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("bom", i) Then
      If reader.IsDBNull(i) Then
        _bom = False
      Else
        _bom = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("componentof", i) Then
      If reader.IsDBNull(i) Then
        _componentof = Nothing
      Else
        _componentof = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("is_component", i) Then
      If reader.IsDBNull(i) Then
        _is_component = False
      Else
        _is_component = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("weight", i) Then
      If reader.IsDBNull(i) Then
        _weight = Nothing
      Else
        _weight = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("weight_ext", i) Then
      If reader.IsDBNull(i) Then
        _weight_ext = Nothing
      Else
        _weight_ext = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("linetotal_exc", i) Then
      If reader.IsDBNull(i) Then
        _linetotal_exc = Nothing
      Else
        _linetotal_exc = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("linetotal_inc", i) Then
      If reader.IsDBNull(i) Then
        _linetotal_inc = Nothing
      Else
        _linetotal_inc = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("associated_prodruns", i) Then
      If reader.IsDBNull(i) Then
        _associated_prodruns = Nothing
      Else
        _associated_prodruns = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("associated_prodruns_qtysum", i) Then
      If reader.IsDBNull(i) Then
        _associated_prodruns_qtysum = Nothing
      Else
        _associated_prodruns_qtysum = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("global_qty_shortfall", i) Then
      If reader.IsDBNull(i) Then
        _global_qty_shortfall = Nothing
      Else
        _global_qty_shortfall = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("first_invoice_date", i) Then
      If reader.IsDBNull(i) Then
        _first_invoice_date = Nothing
      Else
        _first_invoice_date = reader.GetDateTime(i)
      End If
    End If
    If colidx.TryGetValue("currency_roe_default", i) Then
      If reader.IsDBNull(i) Then
        _currency_roe_default = Nothing
      Else
        _currency_roe_default = reader.GetDecimal(i)
      End If
    End If
  End Sub
  <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
    Get
      Return <sql><![CDATA[with 
bomlookup as (
select ST_BILL_OF_MATERIAL_COMPONENT.stockno as component_stockno,LIST(STMASTER.STCODE) as main_stcode 
from 
ST_BILL_OF_MATERIAL_COMPONENT
inner join ST_BILL_OF_MATERIAL on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
inner join STMASTER on (ST_BILL_OF_MATERIAL.STOCKNO = STMASTER.STOCKNO)
group by ST_BILL_OF_MATERIAL_COMPONENT.stockno
),
Invoices as (
select salesorderno,list(invoiceno) as invoicenos,min(invoicedate) as first_invoice_date from inv_invoice where salesorderno is not null group by salesorderno
)                   


  
SELECT
QU_SALES_ORDER_DETAIL.SALESORDERDETAILNO,
  QU_SALES_ORDER.SALESORDERNO,
  coalesce(cast(DBMASTER.DBCODE as varchar(20)),cast('Cash' as varchar(20))) as dbcode,
  coalesce(cast(DBMASTER.NAME as varchar(200)),cast('Cash' as varchar(200))) as customer_name,
  EMPREP.EMPCODE as rep_empcode,
  QU_SALES_ORDER.CAN_BE_FULFILLED,
  QU_SALES_ORDER.SALESORDERSTATUSNO,
  QU_SALES_ORDER_STATUS.DESCRIPTION AS status,
  QU_SALES_ORDER.CUSTOMERNO,
  QU_SALES_ORDER.ORDERDATE,
  QU_SALES_ORDER.CONTACT_NAME,
  QU_SALES_ORDER.REPNO,
  QU_SALES_ORDER.IS_CANCELLED,
  QU_SALES_ORDER.IS_COMPLETE,
  QU_SALES_ORDER.FOLLOWUPDATE,
  QU_SALES_ORDER.ESTIMATED_TIME_ARRIVAL,
  QU_SALES_ORDER.CUSTOMER_ORDERNO,
  QU_SALES_ORDER.CONTACT_NUMBER,
  QU_SALES_ORDER.CONTACT_EMAIL,
  QU_SALES_ORDER.IS_CONFIRMED,    
  QU_SALES_ORDER_DETAIL.LOOKUPCODE,
  (cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision)*STOCK_UNIT_PRICE.UNIT_QUANTITY) as QUANTITY,
  QU_SALES_ORDER_DETAIL.QUANTITY as quantity_in_unit,
  QU_SALES_ORDER_DETAIL.DESCRIPTION,    
  cast(SUBSTRING(QU_SALES_ORDER_DETAIL.DESCRIPTION_LONG FROM 1 FOR 3200) as VARCHAR(3200)) as description_long,    
  QU_SALES_ORDER_DETAIL.NOTE,
  cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_ALLOCATED,
  QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_CANCELLED,
  QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED  * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_INVOICED,
  QU_SALES_ORDER_DETAIL.QUANTITY_PACKED  * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_PACKED,
  (cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision) - QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED) * STOCK_UNIT_PRICE.UNIT_QUANTITY as qty_left_to_invoice,
  QU_SALES_ORDER_DETAIL.UNITPRICE_EXC,
  QU_SALES_ORDER_DETAIL.UNITPRICE_INC,
  QU_SALES_ORDER_DETAIL.DISCOUNT_PERC,
  cast(QU_SALES_ORDER_DETAIL.UNITPRICE_EXC as double precision)
  *((100-QU_SALES_ORDER_DETAIL.DISCOUNT_PERC)/100) 
  *(QU_SALES_ORDER_DETAIL.QUANTITY - QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED) * STOCK_UNIT_PRICE.UNIT_QUANTITY as left_to_invoice_amount_excl,     
  STMASTER.AVECOPR,
  STMASTER.INSTOCK,
  STMASTER.SUPPLISTPRICE,
  STMASTER.STOCK_RESERVED,
  STMASTER.STOCK_AVAILABLE,   
  STMASTER.ONORDER - STMASTER.ONORDER_RESERVED as onorder_available,
  STMASTER.STOCKNO,
  STMASTER.ONORDER,    
  stmaster.stcode,
   cast(STMASTER.STOCK_AVAILABLE AS DECIMAL(18,2)) + cast(STMASTER.onorder AS DECIMAL(18,2)) as DiffSohMinOrderQty,
 STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  stock_global_level.purchase_order_first_eta      as purchase_order_min_eta,
CRMASTER.NAMETRADING as supplier_main,
(stmaster.STOCK_AVAILABLE+stmaster.onorder) as available_plus_onorder,
QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED  * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_ONORDER_ALLOCATED,
(QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED+cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision)) * STOCK_UNIT_PRICE.UNIT_QUANTITY as combined_allocation,
(cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision) - QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED - QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED - QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED - QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED) * STOCK_UNIT_PRICE.UNIT_QUANTITY as qty_shortfall,
QU_SALES_ORDER.IS_DEPOSIT_PAID,
  cast(SUBSTRING(QU_SALES_ORDER.NOTE FROM 1 FOR 3200) as VARCHAR(3200)) as SO_NOTE, 
  cast(SUBSTRING(QU_SALES_ORDER.INTERNAL_NOTE FROM 1 FOR 3200) as VARCHAR(3200)) as SO_INTERNAL_NOTE,

STOCK_STATUS.NAME AS StockStatusDescr,  
  QU_SALES_ORDER.PROJECTNO,
  C_PROJECTS.PROJECT_NAME,
  DBMASTERADDRESS.ADDRESSTYPENO,
  C_ADDRESSTYPE.DESCRIPTION as adresstype,
  C_TOWN.TOWN,
  C_SUBURB.SUBURB,
  C_PROVINCE.PROVINCE,
  C_COUNTRY.COUNTRYNAME,
  stock_global_level.last_grvno as last_grvno,        
  stock_global_level.last_wtono as last_wtono,
  0 as selected,
  QU_SALES_ORDER_STATUS2.DESCRIPTION as status2,  
  sending_warehouse.warehouseno as sending_warehouseno, 
  sending_warehouse.name as sending_warehouse_name,
  packing_warehouse.name as packing_warehouse_name,
  c_branches.branch_name,
  sending_whl.QUANTITY_ON_HAND as wh_QUANTITY_ON_HAND,
  sending_whl.QUANTITY_ON_ORDER as wh_QUANTITY_ON_ORDER,
  sending_whl.quantity_reserved as wh_quantity_reserved,
  sending_whl.quantity_available as wh_quantity_available,
  STMASTER.IS_DISCONTINUED,                                                                                   
  QU_SALES_ORDER_DETAIL.COSTPRICE,
  cast(QU_SALES_ORDER_DETAIL.COSTPRICE as double precision) * QU_SALES_ORDER_DETAIL.QUANTITY as costprice_ext,
  cast(STMASTER.AVECOPR as double precision) * QU_SALES_ORDER_DETAIL.QUANTITY as avgcost_ext,
  stmaster.bom,
  bomlookup.main_stcode as componentof,
iif(bomlookup.main_stcode is null,0,1) as is_component,                                                                    
cast(STMASTER.mass_kg as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY as weight,
cast(STMASTER.mass_kg as double precision) * QU_SALES_ORDER_DETAIL.QUANTITY * STOCK_UNIT_PRICE.UNIT_QUANTITY as weight_ext,
QU_SALES_ORDER_DETAIL.LINETOTAL_EXC,
QU_SALES_ORDER_DETAIL.LINETOTAL_INC,
(SELECT list(prodrunno) FROM St_Bom_Prod_Run_Salesorder WHERE St_Bom_Prod_Run_Salesorder.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO) as associated_prodruns,
(select coalesce(sum(QUANTITY),0) from St_Bom_Prod_Run_Salesorder
inner join ST_BOM_PRODUCTION_RUN on (St_Bom_Prod_Run_Salesorder.PRODRUNNO = ST_BOM_PRODUCTION_RUN.PRODRUNNO)
where St_Bom_Prod_Run_Salesorder.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO) as associated_prodruns_qtysum,
stock_global_level.salesorder_shortfall_byalloc as global_qty_shortfall,
invoices.first_invoice_date as first_invoice_date,
currency_roe_default 

FROM
  QU_SALES_ORDER
  LEFT JOIN QU_SALES_ORDER_DETAIL ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  LEFT JOIN DBMASTER ON QU_SALES_ORDER.CUSTOMERNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMPREP ON QU_SALES_ORDER.REPNO = EMPREP.EMPNO
  LEFT JOIN QU_SALES_ORDER_STATUS ON QU_SALES_ORDER.SALESORDERSTATUSNO = QU_SALES_ORDER_STATUS.SALESORDERSTATUSNO
  LEFT JOIN QU_SALES_ORDER_STATUS2 on (QU_SALES_ORDER.STATUS2NO = QU_SALES_ORDER_STATUS2.STATUS2NO)
  LEFT JOIN STMASTER ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO      
  LEFT JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN STOCK_STATUS ON STMASTER.STATUSNO = STOCK_STATUS.STOCKSTATUSNO    
  LEFT JOIN C_PROJECTS ON QU_SALES_ORDER.PROJECTNO = C_PROJECTS.PROJECTNO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  LEFT JOIN C_PROVINCE ON DBMASTERADDRESS.PROVINCENO = C_PROVINCE.PROVINCENO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_ADDRESSTYPE ON DBMASTERADDRESS.ADDRESSTYPENO = C_ADDRESSTYPE.ADDRESSTYPENO
  LEFT JOIN C_COUNTRY ON DBMASTERADDRESS.COUNTRYNO = C_COUNTRY.COUNTRYNO
  left join STOCK_WAREHOUSE as sending_warehouse on sending_warehouse.warehouseno = qu_sales_order_detail.sending_warehouseno 
  left join STOCK_WAREHOUSE as packing_warehouse on packing_warehouse.warehouseno = qu_sales_order.packing_warehouseno
  left join c_branches on c_branches.branchno = QU_SALES_ORDER.branchno
  left join STOCK_WAREHOUSE_LEVEL as sending_whl on sending_whl.WAREHOUSENO = qu_sales_order_detail.sending_warehouseno AND sending_whl.stockno = qu_sales_order_detail.stockno
  left join bomlookup on bomlookup.component_stockno = stmaster.stockno
  left join stock_global_level on stock_global_level.stockno = stmaster.stockno
  left join Invoices on Invoices.salesorderno = QU_SALES_ORDER.salesorderno]]></sql>.Value()
    End Get
  End Property


  <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
    Get
      Return <sql><![CDATA[SELECT count(*) FROM (with 
bomlookup as (
select ST_BILL_OF_MATERIAL_COMPONENT.stockno as component_stockno,LIST(STMASTER.STCODE) as main_stcode 
from 
ST_BILL_OF_MATERIAL_COMPONENT
inner join ST_BILL_OF_MATERIAL on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
inner join STMASTER on (ST_BILL_OF_MATERIAL.STOCKNO = STMASTER.STOCKNO)
group by ST_BILL_OF_MATERIAL_COMPONENT.stockno
),
Invoices as (
select salesorderno,list(invoiceno) as invoicenos,min(invoicedate) as first_invoice_date from inv_invoice where salesorderno is not null group by salesorderno
)                   


  
SELECT
QU_SALES_ORDER_DETAIL.SALESORDERDETAILNO,
  QU_SALES_ORDER.SALESORDERNO,
  coalesce(cast(DBMASTER.DBCODE as varchar(20)),cast('Cash' as varchar(20))) as dbcode,
  coalesce(cast(DBMASTER.NAME as varchar(200)),cast('Cash' as varchar(200))) as customer_name,
  EMPREP.EMPCODE as rep_empcode,
  QU_SALES_ORDER.CAN_BE_FULFILLED,
  QU_SALES_ORDER.SALESORDERSTATUSNO,
  QU_SALES_ORDER_STATUS.DESCRIPTION AS status,
  QU_SALES_ORDER.CUSTOMERNO,
  QU_SALES_ORDER.ORDERDATE,
  QU_SALES_ORDER.CONTACT_NAME,
  QU_SALES_ORDER.REPNO,
  QU_SALES_ORDER.IS_CANCELLED,
  QU_SALES_ORDER.IS_COMPLETE,
  QU_SALES_ORDER.FOLLOWUPDATE,
  QU_SALES_ORDER.ESTIMATED_TIME_ARRIVAL,
  QU_SALES_ORDER.CUSTOMER_ORDERNO,
  QU_SALES_ORDER.CONTACT_NUMBER,
  QU_SALES_ORDER.CONTACT_EMAIL,
  QU_SALES_ORDER.IS_CONFIRMED,    
  QU_SALES_ORDER_DETAIL.LOOKUPCODE,
  (cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision)*STOCK_UNIT_PRICE.UNIT_QUANTITY) as QUANTITY,
  QU_SALES_ORDER_DETAIL.QUANTITY as quantity_in_unit,
  QU_SALES_ORDER_DETAIL.DESCRIPTION,    
  cast(SUBSTRING(QU_SALES_ORDER_DETAIL.DESCRIPTION_LONG FROM 1 FOR 3200) as VARCHAR(3200)) as description_long,    
  QU_SALES_ORDER_DETAIL.NOTE,
  cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_ALLOCATED,
  QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_CANCELLED,
  QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED  * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_INVOICED,
  QU_SALES_ORDER_DETAIL.QUANTITY_PACKED  * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_PACKED,
  (cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision) - QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED) * STOCK_UNIT_PRICE.UNIT_QUANTITY as qty_left_to_invoice,
  QU_SALES_ORDER_DETAIL.UNITPRICE_EXC,
  QU_SALES_ORDER_DETAIL.UNITPRICE_INC,
  QU_SALES_ORDER_DETAIL.DISCOUNT_PERC,
  cast(QU_SALES_ORDER_DETAIL.UNITPRICE_EXC as double precision)
  *((100-QU_SALES_ORDER_DETAIL.DISCOUNT_PERC)/100) 
  *(QU_SALES_ORDER_DETAIL.QUANTITY - QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED) * STOCK_UNIT_PRICE.UNIT_QUANTITY as left_to_invoice_amount_excl,     
  STMASTER.AVECOPR,
  STMASTER.INSTOCK,
  STMASTER.SUPPLISTPRICE,
  STMASTER.STOCK_RESERVED,
  STMASTER.STOCK_AVAILABLE,   
  STMASTER.ONORDER - STMASTER.ONORDER_RESERVED as onorder_available,
  STMASTER.STOCKNO,
  STMASTER.ONORDER,    
  stmaster.stcode,
   cast(STMASTER.STOCK_AVAILABLE AS DECIMAL(18,2)) + cast(STMASTER.onorder AS DECIMAL(18,2)) as DiffSohMinOrderQty,
 STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  stock_global_level.purchase_order_first_eta      as purchase_order_min_eta,
CRMASTER.NAMETRADING as supplier_main,
(stmaster.STOCK_AVAILABLE+stmaster.onorder) as available_plus_onorder,
QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED  * STOCK_UNIT_PRICE.UNIT_QUANTITY as QUANTITY_ONORDER_ALLOCATED,
(QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED+cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision)) * STOCK_UNIT_PRICE.UNIT_QUANTITY as combined_allocation,
(cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision) - QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED - QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED - QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED - QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED) * STOCK_UNIT_PRICE.UNIT_QUANTITY as qty_shortfall,
QU_SALES_ORDER.IS_DEPOSIT_PAID,
  cast(SUBSTRING(QU_SALES_ORDER.NOTE FROM 1 FOR 3200) as VARCHAR(3200)) as SO_NOTE, 
  cast(SUBSTRING(QU_SALES_ORDER.INTERNAL_NOTE FROM 1 FOR 3200) as VARCHAR(3200)) as SO_INTERNAL_NOTE,

STOCK_STATUS.NAME AS StockStatusDescr,  
  QU_SALES_ORDER.PROJECTNO,
  C_PROJECTS.PROJECT_NAME,
  DBMASTERADDRESS.ADDRESSTYPENO,
  C_ADDRESSTYPE.DESCRIPTION as adresstype,
  C_TOWN.TOWN,
  C_SUBURB.SUBURB,
  C_PROVINCE.PROVINCE,
  C_COUNTRY.COUNTRYNAME,
  stock_global_level.last_grvno as last_grvno,        
  stock_global_level.last_wtono as last_wtono,
  0 as selected,
  QU_SALES_ORDER_STATUS2.DESCRIPTION as status2,  
  sending_warehouse.warehouseno as sending_warehouseno, 
  sending_warehouse.name as sending_warehouse_name,
  packing_warehouse.name as packing_warehouse_name,
  c_branches.branch_name,
  sending_whl.QUANTITY_ON_HAND as wh_QUANTITY_ON_HAND,
  sending_whl.QUANTITY_ON_ORDER as wh_QUANTITY_ON_ORDER,
  sending_whl.quantity_reserved as wh_quantity_reserved,
  sending_whl.quantity_available as wh_quantity_available,
  STMASTER.IS_DISCONTINUED,                                                                                   
  QU_SALES_ORDER_DETAIL.COSTPRICE,
  cast(QU_SALES_ORDER_DETAIL.COSTPRICE as double precision) * QU_SALES_ORDER_DETAIL.QUANTITY as costprice_ext,
  cast(STMASTER.AVECOPR as double precision) * QU_SALES_ORDER_DETAIL.QUANTITY as avgcost_ext,
  stmaster.bom,
  bomlookup.main_stcode as componentof,
iif(bomlookup.main_stcode is null,0,1) as is_component,                                                                    
cast(STMASTER.mass_kg as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY as weight,
cast(STMASTER.mass_kg as double precision) * QU_SALES_ORDER_DETAIL.QUANTITY * STOCK_UNIT_PRICE.UNIT_QUANTITY as weight_ext,
QU_SALES_ORDER_DETAIL.LINETOTAL_EXC,
QU_SALES_ORDER_DETAIL.LINETOTAL_INC,
(SELECT list(prodrunno) FROM St_Bom_Prod_Run_Salesorder WHERE St_Bom_Prod_Run_Salesorder.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO) as associated_prodruns,
(select coalesce(sum(QUANTITY),0) from St_Bom_Prod_Run_Salesorder
inner join ST_BOM_PRODUCTION_RUN on (St_Bom_Prod_Run_Salesorder.PRODRUNNO = ST_BOM_PRODUCTION_RUN.PRODRUNNO)
where St_Bom_Prod_Run_Salesorder.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO) as associated_prodruns_qtysum,
stock_global_level.salesorder_shortfall_byalloc as global_qty_shortfall,
invoices.first_invoice_date as first_invoice_date,
currency_roe_default 

FROM
  QU_SALES_ORDER
  LEFT JOIN QU_SALES_ORDER_DETAIL ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  LEFT JOIN DBMASTER ON QU_SALES_ORDER.CUSTOMERNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMPREP ON QU_SALES_ORDER.REPNO = EMPREP.EMPNO
  LEFT JOIN QU_SALES_ORDER_STATUS ON QU_SALES_ORDER.SALESORDERSTATUSNO = QU_SALES_ORDER_STATUS.SALESORDERSTATUSNO
  LEFT JOIN QU_SALES_ORDER_STATUS2 on (QU_SALES_ORDER.STATUS2NO = QU_SALES_ORDER_STATUS2.STATUS2NO)
  LEFT JOIN STMASTER ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO      
  LEFT JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN STOCK_STATUS ON STMASTER.STATUSNO = STOCK_STATUS.STOCKSTATUSNO    
  LEFT JOIN C_PROJECTS ON QU_SALES_ORDER.PROJECTNO = C_PROJECTS.PROJECTNO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  LEFT JOIN C_PROVINCE ON DBMASTERADDRESS.PROVINCENO = C_PROVINCE.PROVINCENO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_ADDRESSTYPE ON DBMASTERADDRESS.ADDRESSTYPENO = C_ADDRESSTYPE.ADDRESSTYPENO
  LEFT JOIN C_COUNTRY ON DBMASTERADDRESS.COUNTRYNO = C_COUNTRY.COUNTRYNO
  left join STOCK_WAREHOUSE as sending_warehouse on sending_warehouse.warehouseno = qu_sales_order_detail.sending_warehouseno 
  left join STOCK_WAREHOUSE as packing_warehouse on packing_warehouse.warehouseno = qu_sales_order.packing_warehouseno
  left join c_branches on c_branches.branchno = QU_SALES_ORDER.branchno
  left join STOCK_WAREHOUSE_LEVEL as sending_whl on sending_whl.WAREHOUSENO = qu_sales_order_detail.sending_warehouseno AND sending_whl.stockno = qu_sales_order_detail.stockno
  left join bomlookup on bomlookup.component_stockno = stmaster.stockno
  left join stock_global_level on stock_global_level.stockno = stmaster.stockno
  left join Invoices on Invoices.salesorderno = QU_SALES_ORDER.salesorderno)]]></sql>.Value()
    End Get
  End Property

#End Region
End Class
End Namespace
#End Region
