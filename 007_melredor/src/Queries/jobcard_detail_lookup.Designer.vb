Imports System.Runtime.Serialization
Imports AppCore
Imports System.Linq

Namespace Queries


Partial Public Class jobcard_detail_lookup
    Inherits melredor.DDBaseGeneric(Of jobcard_detail_lookup)

#Region " Properties "

    Private _jobno As Nullable(Of Integer)
    Private _datein As Nullable(Of Date)
    Private _datecompleted As Nullable(Of Date)
    Private _datestart As Nullable(Of Date)
    Private _contact As String
    Private _name As String
    Private _initial As String
    Private _custno As Nullable(Of Integer)
    Private _jobcardtype As String
    Private _jobcardtypedesc As String
    Private _completed As Boolean
    Private _aktief As Boolean
    Private _cancelled As Boolean
    Private _invoiceno As Nullable(Of Integer)
    Private _employeeno As Nullable(Of Integer)
    Private _technicianno As Nullable(Of Integer)
    Private _empcode_tech As String
    Private _empcode_rep As String
    Private _is_ready_for_collection As Boolean
    Private _quoteno As Nullable(Of Integer)
    Private _unitprice_exc As Decimal
    Private _unitprice_inc As Decimal
    Private _linetotal_exc As Decimal
    Private _linetotal_inc As Decimal
    Private _quantity As Decimal
    Private _costprice As Decimal
    Private _costprice_ext As Decimal
    Private _stockno As Nullable(Of Integer)
    Private _avecopr As Decimal
    Private _avecopr_ext As Decimal
    Private _description1 As String
    Private _stcode As String
    Private _stock_reserved As Decimal
    Private _stock_available As Decimal
    Private _onorder As Decimal
    Private _instock As Decimal
    Private _jc_equipno As Nullable(Of Integer)
    Private _jc_equip_itemcode As String
    Private _jc_equip_descr As String
    Private _jc_equip_model As String
    Private _jc_equip_make As String
    Private _branch_name As String
    Private _grossprofit As Decimal
    Private _detail_equipmentno As Nullable(Of Integer)
    Private _detail_equip_itemcode As String
    Private _detail_equip_descr As String
    Private _project_name As String
    Private _stock_group_displaytext As String
    Private _counterreading As Decimal
    Private _serviceitem As Boolean
    Private _paidby_name As String
    Private _custom_bool_1 As Boolean
    Private _custom_bool_2 As Boolean
    Private _custom_str_1 As String
    Private _custom_str_2 As String
    Private _custom_str_3 As String
    Private _custom_str_4 As String
    Private _auditno As Nullable(Of Integer)
    Private _faultdescription As String
    Private _memo As String
    Private _jobtype_description As String
    Private _jobstatus_description As String
    Private _timepromised As Nullable(Of Date)
    Private _is_deposit_paid As Boolean
    Private _deposit_amount_paid As Decimal
    Private _is_comeback As Boolean
    Private _comeback_of_jobno As Nullable(Of Integer)
    Private _purchaseordernos As String

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret = New Dictionary(Of String, Type)(68)
        ret("jobno") = GetType(Nullable(Of Integer))
        ret("datein") = GetType(Nullable(Of Date))
        ret("datecompleted") = GetType(Nullable(Of Date))
        ret("datestart") = GetType(Nullable(Of Date))
        ret("contact") = GetType(String)
        ret("name") = GetType(String)
        ret("initial") = GetType(String)
        ret("custno") = GetType(Nullable(Of Integer))
        ret("jobcardtype") = GetType(String)
        ret("jobcardtypedesc") = GetType(String)
        ret("completed") = GetType(Boolean)
        ret("aktief") = GetType(Boolean)
        ret("cancelled") = GetType(Boolean)
        ret("invoiceno") = GetType(Nullable(Of Integer))
        ret("employeeno") = GetType(Nullable(Of Integer))
        ret("technicianno") = GetType(Nullable(Of Integer))
        ret("empcode_tech") = GetType(String)
        ret("empcode_rep") = GetType(String)
        ret("is_ready_for_collection") = GetType(Boolean)
        ret("quoteno") = GetType(Nullable(Of Integer))
        ret("unitprice_exc") = GetType(Decimal)
        ret("unitprice_inc") = GetType(Decimal)
        ret("linetotal_exc") = GetType(Decimal)
        ret("linetotal_inc") = GetType(Decimal)
        ret("quantity") = GetType(Decimal)
        ret("costprice") = GetType(Decimal)
        ret("costprice_ext") = GetType(Decimal)
        ret("stockno") = GetType(Nullable(Of Integer))
        ret("avecopr") = GetType(Decimal)
        ret("avecopr_ext") = GetType(Decimal)
        ret("description1") = GetType(String)
        ret("stcode") = GetType(String)
        ret("stock_reserved") = GetType(Decimal)
        ret("stock_available") = GetType(Decimal)
        ret("onorder") = GetType(Decimal)
        ret("instock") = GetType(Decimal)
        ret("jc_equipno") = GetType(Nullable(Of Integer))
        ret("jc_equip_itemcode") = GetType(String)
        ret("jc_equip_descr") = GetType(String)
        ret("jc_equip_model") = GetType(String)
        ret("jc_equip_make") = GetType(String)
        ret("branch_name") = GetType(String)
        ret("grossprofit") = GetType(Decimal)
        ret("detail_equipmentno") = GetType(Nullable(Of Integer))
        ret("detail_equip_itemcode") = GetType(String)
        ret("detail_equip_descr") = GetType(String)
        ret("project_name") = GetType(String)
        ret("stock_group_displaytext") = GetType(String)
        ret("counterreading") = GetType(Decimal)
        ret("serviceitem") = GetType(Boolean)
        ret("paidby_name") = GetType(String)
        ret("custom_bool_1") = GetType(Boolean)
        ret("custom_bool_2") = GetType(Boolean)
        ret("custom_str_1") = GetType(String)
        ret("custom_str_2") = GetType(String)
        ret("custom_str_3") = GetType(String)
        ret("custom_str_4") = GetType(String)
        ret("auditno") = GetType(Nullable(Of Integer))
        ret("faultdescription") = GetType(String)
        ret("memo") = GetType(String)
        ret("jobtype_description") = GetType(String)
        ret("jobstatus_description") = GetType(String)
        ret("timepromised") = GetType(Nullable(Of Date))
        ret("is_deposit_paid") = GetType(Boolean)
        ret("deposit_amount_paid") = GetType(Decimal)
        ret("is_comeback") = GetType(Boolean)
        ret("comeback_of_jobno") = GetType(Nullable(Of Integer))
        ret("purchaseordernos") = GetType(String)
        Return ret
    End Function

    <IgnoreDataMember()>
    Public ReadOnly Property __qhash As String
        Get
            Return "6c901211e6420fb8d9ad7576b256665765e481ed"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    <DataMember()>
    Public Overridable Property jobno As Nullable(Of Integer)
        Get
            Return _jobno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _jobno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_jobno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jobno = value
                PropertyHasChanged("jobno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property datein As Nullable(Of Date)
        Get
            Return _datein
        End Get
        Set(value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _datein.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_datein) Then
                hasChanged = True
            End If
            If hasChanged Then
                _datein = value
                PropertyHasChanged("datein")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property datecompleted As Nullable(Of Date)
        Get
            Return _datecompleted
        End Get
        Set(value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _datecompleted.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_datecompleted) Then
                hasChanged = True
            End If
            If hasChanged Then
                _datecompleted = value
                PropertyHasChanged("datecompleted")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property datestart As Nullable(Of Date)
        Get
            Return _datestart
        End Get
        Set(value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _datestart.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_datestart) Then
                hasChanged = True
            End If
            If hasChanged Then
                _datestart = value
                PropertyHasChanged("datestart")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property contact As String
        Get
            Return _contact
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _contact IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_contact) Then
                hasChanged = True
            End If
            If hasChanged Then
                _contact = value
                PropertyHasChanged("contact")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _name IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property initial As String
        Get
            Return _initial
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _initial IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_initial) Then
                hasChanged = True
            End If
            If hasChanged Then
                _initial = value
                PropertyHasChanged("initial")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property custno As Nullable(Of Integer)
        Get
            Return _custno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _custno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_custno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jobcardtype As String
        Get
            Return _jobcardtype
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _jobcardtype IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jobcardtype) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jobcardtype = value
                PropertyHasChanged("jobcardtype")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jobcardtypedesc As String
        Get
            Return _jobcardtypedesc
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _jobcardtypedesc IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jobcardtypedesc) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jobcardtypedesc = value
                PropertyHasChanged("jobcardtypedesc")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property completed As Boolean
        Get
            Return _completed
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._completed <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _completed = value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property aktief As Boolean
        Get
            Return _aktief
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._aktief <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _aktief = value
                PropertyHasChanged("aktief")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property cancelled As Boolean
        Get
            Return _cancelled
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._cancelled <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _cancelled = value
                PropertyHasChanged("cancelled")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property invoiceno As Nullable(Of Integer)
        Get
            Return _invoiceno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _invoiceno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_invoiceno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property employeeno As Nullable(Of Integer)
        Get
            Return _employeeno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _employeeno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_employeeno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _employeeno = value
                PropertyHasChanged("employeeno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property technicianno As Nullable(Of Integer)
        Get
            Return _technicianno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _technicianno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_technicianno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _technicianno = value
                PropertyHasChanged("technicianno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property empcode_tech As String
        Get
            Return _empcode_tech
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _empcode_tech IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_empcode_tech) Then
                hasChanged = True
            End If
            If hasChanged Then
                _empcode_tech = value
                PropertyHasChanged("empcode_tech")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property empcode_rep As String
        Get
            Return _empcode_rep
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _empcode_rep IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_empcode_rep) Then
                hasChanged = True
            End If
            If hasChanged Then
                _empcode_rep = value
                PropertyHasChanged("empcode_rep")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property is_ready_for_collection As Boolean
        Get
            Return _is_ready_for_collection
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._is_ready_for_collection <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _is_ready_for_collection = value
                PropertyHasChanged("is_ready_for_collection")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property quoteno As Nullable(Of Integer)
        Get
            Return _quoteno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _quoteno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_quoteno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _quoteno = value
                PropertyHasChanged("quoteno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property unitprice_exc As Decimal
        Get
            Return _unitprice_exc
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._unitprice_exc <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _unitprice_exc = value
                PropertyHasChanged("unitprice_exc")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property unitprice_inc As Decimal
        Get
            Return _unitprice_inc
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._unitprice_inc <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _unitprice_inc = value
                PropertyHasChanged("unitprice_inc")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property linetotal_exc As Decimal
        Get
            Return _linetotal_exc
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._linetotal_exc <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _linetotal_exc = value
                PropertyHasChanged("linetotal_exc")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property linetotal_inc As Decimal
        Get
            Return _linetotal_inc
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._linetotal_inc <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _linetotal_inc = value
                PropertyHasChanged("linetotal_inc")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._quantity <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _quantity = value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property costprice As Decimal
        Get
            Return _costprice
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._costprice <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _costprice = value
                PropertyHasChanged("costprice")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property costprice_ext As Decimal
        Get
            Return _costprice_ext
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._costprice_ext <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _costprice_ext = value
                PropertyHasChanged("costprice_ext")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property stockno As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _stockno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_stockno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property avecopr As Decimal
        Get
            Return _avecopr
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._avecopr <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _avecopr = value
                PropertyHasChanged("avecopr")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property avecopr_ext As Decimal
        Get
            Return _avecopr_ext
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._avecopr_ext <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _avecopr_ext = value
                PropertyHasChanged("avecopr_ext")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _description1 IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_description1) Then
                hasChanged = True
            End If
            If hasChanged Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_stcode) Then
                hasChanged = True
            End If
            If hasChanged Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property stock_reserved As Decimal
        Get
            Return _stock_reserved
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._stock_reserved <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _stock_reserved = value
                PropertyHasChanged("stock_reserved")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property stock_available As Decimal
        Get
            Return _stock_available
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._stock_available <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _stock_available = value
                PropertyHasChanged("stock_available")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property onorder As Decimal
        Get
            Return _onorder
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._onorder <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _onorder = value
                PropertyHasChanged("onorder")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property instock As Decimal
        Get
            Return _instock
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._instock <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _instock = value
                PropertyHasChanged("instock")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jc_equipno As Nullable(Of Integer)
        Get
            Return _jc_equipno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _jc_equipno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_jc_equipno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jc_equipno = value
                PropertyHasChanged("jc_equipno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jc_equip_itemcode As String
        Get
            Return _jc_equip_itemcode
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _jc_equip_itemcode IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jc_equip_itemcode) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jc_equip_itemcode = value
                PropertyHasChanged("jc_equip_itemcode")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jc_equip_descr As String
        Get
            Return _jc_equip_descr
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _jc_equip_descr IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jc_equip_descr) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jc_equip_descr = value
                PropertyHasChanged("jc_equip_descr")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jc_equip_model As String
        Get
            Return _jc_equip_model
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _jc_equip_model IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jc_equip_model) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jc_equip_model = value
                PropertyHasChanged("jc_equip_model")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jc_equip_make As String
        Get
            Return _jc_equip_make
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _jc_equip_make IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jc_equip_make) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jc_equip_make = value
                PropertyHasChanged("jc_equip_make")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property branch_name As String
        Get
            Return _branch_name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _branch_name IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_branch_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property grossprofit As Decimal
        Get
            Return _grossprofit
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._grossprofit <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _grossprofit = value
                PropertyHasChanged("grossprofit")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property detail_equipmentno As Nullable(Of Integer)
        Get
            Return _detail_equipmentno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _detail_equipmentno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_detail_equipmentno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _detail_equipmentno = value
                PropertyHasChanged("detail_equipmentno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property detail_equip_itemcode As String
        Get
            Return _detail_equip_itemcode
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _detail_equip_itemcode IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_detail_equip_itemcode) Then
                hasChanged = True
            End If
            If hasChanged Then
                _detail_equip_itemcode = value
                PropertyHasChanged("detail_equip_itemcode")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property detail_equip_descr As String
        Get
            Return _detail_equip_descr
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _detail_equip_descr IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_detail_equip_descr) Then
                hasChanged = True
            End If
            If hasChanged Then
                _detail_equip_descr = value
                PropertyHasChanged("detail_equip_descr")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property project_name As String
        Get
            Return _project_name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _project_name IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_project_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _project_name = value
                PropertyHasChanged("project_name")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property stock_group_displaytext As String
        Get
            Return _stock_group_displaytext
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _stock_group_displaytext IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_stock_group_displaytext) Then
                hasChanged = True
            End If
            If hasChanged Then
                _stock_group_displaytext = value
                PropertyHasChanged("stock_group_displaytext")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property counterreading As Decimal
        Get
            Return _counterreading
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._counterreading <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _counterreading = value
                PropertyHasChanged("counterreading")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property serviceitem As Boolean
        Get
            Return _serviceitem
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._serviceitem <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _serviceitem = value
                PropertyHasChanged("serviceitem")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property paidby_name As String
        Get
            Return _paidby_name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _paidby_name IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_paidby_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _paidby_name = value
                PropertyHasChanged("paidby_name")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property custom_bool_1 As Boolean
        Get
            Return _custom_bool_1
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._custom_bool_1 <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _custom_bool_1 = value
                PropertyHasChanged("custom_bool_1")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property custom_bool_2 As Boolean
        Get
            Return _custom_bool_2
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._custom_bool_2 <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _custom_bool_2 = value
                PropertyHasChanged("custom_bool_2")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property custom_str_1 As String
        Get
            Return _custom_str_1
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _custom_str_1 IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_custom_str_1) Then
                hasChanged = True
            End If
            If hasChanged Then
                _custom_str_1 = value
                PropertyHasChanged("custom_str_1")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property custom_str_2 As String
        Get
            Return _custom_str_2
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _custom_str_2 IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_custom_str_2) Then
                hasChanged = True
            End If
            If hasChanged Then
                _custom_str_2 = value
                PropertyHasChanged("custom_str_2")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property custom_str_3 As String
        Get
            Return _custom_str_3
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _custom_str_3 IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_custom_str_3) Then
                hasChanged = True
            End If
            If hasChanged Then
                _custom_str_3 = value
                PropertyHasChanged("custom_str_3")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property custom_str_4 As String
        Get
            Return _custom_str_4
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _custom_str_4 IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_custom_str_4) Then
                hasChanged = True
            End If
            If hasChanged Then
                _custom_str_4 = value
                PropertyHasChanged("custom_str_4")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property auditno As Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _auditno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_auditno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property faultdescription As String
        Get
            Return _faultdescription
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _faultdescription IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_faultdescription) Then
                hasChanged = True
            End If
            If hasChanged Then
                _faultdescription = value
                PropertyHasChanged("faultdescription")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property memo As String
        Get
            Return _memo
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _memo IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_memo) Then
                hasChanged = True
            End If
            If hasChanged Then
                _memo = value
                PropertyHasChanged("memo")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jobtype_description As String
        Get
            Return _jobtype_description
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _jobtype_description IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jobtype_description) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jobtype_description = value
                PropertyHasChanged("jobtype_description")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property jobstatus_description As String
        Get
            Return _jobstatus_description
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _jobstatus_description IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jobstatus_description) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jobstatus_description = value
                PropertyHasChanged("jobstatus_description")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property timepromised As Nullable(Of Date)
        Get
            Return _timepromised
        End Get
        Set(value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _timepromised.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_timepromised) Then
                hasChanged = True
            End If
            If hasChanged Then
                _timepromised = value
                PropertyHasChanged("timepromised")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property is_deposit_paid As Boolean
        Get
            Return _is_deposit_paid
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._is_deposit_paid <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _is_deposit_paid = value
                PropertyHasChanged("is_deposit_paid")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property deposit_amount_paid As Decimal
        Get
            Return _deposit_amount_paid
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Me._deposit_amount_paid <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _deposit_amount_paid = value
                PropertyHasChanged("deposit_amount_paid")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property is_comeback As Boolean
        Get
            Return _is_comeback
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Me._is_comeback <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _is_comeback = value
                PropertyHasChanged("is_comeback")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property comeback_of_jobno As Nullable(Of Integer)
        Get
            Return _comeback_of_jobno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue AndAlso _comeback_of_jobno.HasValue Then
                hasChanged = True
            ElseIf Not value.Equals(_comeback_of_jobno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _comeback_of_jobno = value
                PropertyHasChanged("comeback_of_jobno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property purchaseordernos As String
        Get
            Return _purchaseordernos
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If _purchaseordernos IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_purchaseordernos) Then
                hasChanged = True
            End If
            If hasChanged Then
                _purchaseordernos = value
                PropertyHasChanged("purchaseordernos")
            End If
        End Set
    End Property

#End Region

    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim val As Object = Nothing
        If dict.TryGetValue("jobno", val) Then
            If val Is DBNull.Value Then
                Me._jobno = Nothing
            Else
                Me._jobno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("datein", val) Then
            If val Is DBNull.Value Then
                Me._datein = Nothing
            Else
                Me._datein = CType(val, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("datecompleted", val) Then
            If val Is DBNull.Value Then
                Me._datecompleted = Nothing
            Else
                Me._datecompleted = CType(val, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("datestart", val) Then
            If val Is DBNull.Value Then
                Me._datestart = Nothing
            Else
                Me._datestart = CType(val, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("contact", val) Then
            If val Is DBNull.Value Then
                Me._contact = Nothing
            Else
                Me._contact = CStr(val)
            End If
        End If
        If dict.TryGetValue("name", val) Then
            If val Is DBNull.Value Then
                Me._name = Nothing
            Else
                Me._name = CStr(val)
            End If
        End If
        If dict.TryGetValue("initial", val) Then
            If val Is DBNull.Value Then
                Me._initial = Nothing
            Else
                Me._initial = CStr(val)
            End If
        End If
        If dict.TryGetValue("custno", val) Then
            If val Is DBNull.Value Then
                Me._custno = Nothing
            Else
                Me._custno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("jobcardtype", val) Then
            If val Is DBNull.Value Then
                Me._jobcardtype = Nothing
            Else
                Me._jobcardtype = CStr(val)
            End If
        End If
        If dict.TryGetValue("jobcardtypedesc", val) Then
            If val Is DBNull.Value Then
                Me._jobcardtypedesc = Nothing
            Else
                Me._jobcardtypedesc = CStr(val)
            End If
        End If
        If dict.TryGetValue("completed", val) Then
            If val Is DBNull.Value Then
                Me._completed = False
            Else
                Me._completed = CBool(val)
            End If
        End If
        If dict.TryGetValue("aktief", val) Then
            If val Is DBNull.Value Then
                Me._aktief = False
            Else
                Me._aktief = CBool(val)
            End If
        End If
        If dict.TryGetValue("cancelled", val) Then
            If val Is DBNull.Value Then
                Me._cancelled = False
            Else
                Me._cancelled = CBool(val)
            End If
        End If
        If dict.TryGetValue("invoiceno", val) Then
            If val Is DBNull.Value Then
                Me._invoiceno = Nothing
            Else
                Me._invoiceno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("employeeno", val) Then
            If val Is DBNull.Value Then
                Me._employeeno = Nothing
            Else
                Me._employeeno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("technicianno", val) Then
            If val Is DBNull.Value Then
                Me._technicianno = Nothing
            Else
                Me._technicianno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("empcode_tech", val) Then
            If val Is DBNull.Value Then
                Me._empcode_tech = Nothing
            Else
                Me._empcode_tech = CStr(val)
            End If
        End If
        If dict.TryGetValue("empcode_rep", val) Then
            If val Is DBNull.Value Then
                Me._empcode_rep = Nothing
            Else
                Me._empcode_rep = CStr(val)
            End If
        End If
        If dict.TryGetValue("is_ready_for_collection", val) Then
            If val Is DBNull.Value Then
                Me._is_ready_for_collection = False
            Else
                Me._is_ready_for_collection = CBool(val)
            End If
        End If
        If dict.TryGetValue("quoteno", val) Then
            If val Is DBNull.Value Then
                Me._quoteno = Nothing
            Else
                Me._quoteno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("unitprice_exc", val) Then
            If val Is DBNull.Value Then
                Me._unitprice_exc = Nothing
            Else
                Me._unitprice_exc = CDec(val)
            End If
        End If
        If dict.TryGetValue("unitprice_inc", val) Then
            If val Is DBNull.Value Then
                Me._unitprice_inc = Nothing
            Else
                Me._unitprice_inc = CDec(val)
            End If
        End If
        If dict.TryGetValue("linetotal_exc", val) Then
            If val Is DBNull.Value Then
                Me._linetotal_exc = Nothing
            Else
                Me._linetotal_exc = CDec(val)
            End If
        End If
        If dict.TryGetValue("linetotal_inc", val) Then
            If val Is DBNull.Value Then
                Me._linetotal_inc = Nothing
            Else
                Me._linetotal_inc = CDec(val)
            End If
        End If
        If dict.TryGetValue("quantity", val) Then
            If val Is DBNull.Value Then
                Me._quantity = Nothing
            Else
                Me._quantity = CDec(val)
            End If
        End If
        If dict.TryGetValue("costprice", val) Then
            If val Is DBNull.Value Then
                Me._costprice = Nothing
            Else
                Me._costprice = CDec(val)
            End If
        End If
        If dict.TryGetValue("costprice_ext", val) Then
            If val Is DBNull.Value Then
                Me._costprice_ext = Nothing
            Else
                Me._costprice_ext = CDec(val)
            End If
        End If
        If dict.TryGetValue("stockno", val) Then
            If val Is DBNull.Value Then
                Me._stockno = Nothing
            Else
                Me._stockno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("avecopr", val) Then
            If val Is DBNull.Value Then
                Me._avecopr = Nothing
            Else
                Me._avecopr = CDec(val)
            End If
        End If
        If dict.TryGetValue("avecopr_ext", val) Then
            If val Is DBNull.Value Then
                Me._avecopr_ext = Nothing
            Else
                Me._avecopr_ext = CDec(val)
            End If
        End If
        If dict.TryGetValue("description1", val) Then
            If val Is DBNull.Value Then
                Me._description1 = Nothing
            Else
                Me._description1 = CStr(val)
            End If
        End If
        If dict.TryGetValue("stcode", val) Then
            If val Is DBNull.Value Then
                Me._stcode = Nothing
            Else
                Me._stcode = CStr(val)
            End If
        End If
        If dict.TryGetValue("stock_reserved", val) Then
            If val Is DBNull.Value Then
                Me._stock_reserved = Nothing
            Else
                Me._stock_reserved = CDec(val)
            End If
        End If
        If dict.TryGetValue("stock_available", val) Then
            If val Is DBNull.Value Then
                Me._stock_available = Nothing
            Else
                Me._stock_available = CDec(val)
            End If
        End If
        If dict.TryGetValue("onorder", val) Then
            If val Is DBNull.Value Then
                Me._onorder = Nothing
            Else
                Me._onorder = CDec(val)
            End If
        End If
        If dict.TryGetValue("instock", val) Then
            If val Is DBNull.Value Then
                Me._instock = Nothing
            Else
                Me._instock = CDec(val)
            End If
        End If
        If dict.TryGetValue("jc_equipno", val) Then
            If val Is DBNull.Value Then
                Me._jc_equipno = Nothing
            Else
                Me._jc_equipno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("jc_equip_itemcode", val) Then
            If val Is DBNull.Value Then
                Me._jc_equip_itemcode = Nothing
            Else
                Me._jc_equip_itemcode = CStr(val)
            End If
        End If
        If dict.TryGetValue("jc_equip_descr", val) Then
            If val Is DBNull.Value Then
                Me._jc_equip_descr = Nothing
            Else
                Me._jc_equip_descr = CStr(val)
            End If
        End If
        If dict.TryGetValue("jc_equip_model", val) Then
            If val Is DBNull.Value Then
                Me._jc_equip_model = Nothing
            Else
                Me._jc_equip_model = CStr(val)
            End If
        End If
        If dict.TryGetValue("jc_equip_make", val) Then
            If val Is DBNull.Value Then
                Me._jc_equip_make = Nothing
            Else
                Me._jc_equip_make = CStr(val)
            End If
        End If
        If dict.TryGetValue("branch_name", val) Then
            If val Is DBNull.Value Then
                Me._branch_name = Nothing
            Else
                Me._branch_name = CStr(val)
            End If
        End If
        If dict.TryGetValue("grossprofit", val) Then
            If val Is DBNull.Value Then
                Me._grossprofit = Nothing
            Else
                Me._grossprofit = CDec(val)
            End If
        End If
        If dict.TryGetValue("detail_equipmentno", val) Then
            If val Is DBNull.Value Then
                Me._detail_equipmentno = Nothing
            Else
                Me._detail_equipmentno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("detail_equip_itemcode", val) Then
            If val Is DBNull.Value Then
                Me._detail_equip_itemcode = Nothing
            Else
                Me._detail_equip_itemcode = CStr(val)
            End If
        End If
        If dict.TryGetValue("detail_equip_descr", val) Then
            If val Is DBNull.Value Then
                Me._detail_equip_descr = Nothing
            Else
                Me._detail_equip_descr = CStr(val)
            End If
        End If
        If dict.TryGetValue("project_name", val) Then
            If val Is DBNull.Value Then
                Me._project_name = Nothing
            Else
                Me._project_name = CStr(val)
            End If
        End If
        If dict.TryGetValue("stock_group_displaytext", val) Then
            If val Is DBNull.Value Then
                Me._stock_group_displaytext = Nothing
            Else
                Me._stock_group_displaytext = CStr(val)
            End If
        End If
        If dict.TryGetValue("counterreading", val) Then
            If val Is DBNull.Value Then
                Me._counterreading = Nothing
            Else
                Me._counterreading = CDec(val)
            End If
        End If
        If dict.TryGetValue("serviceitem", val) Then
            If val Is DBNull.Value Then
                Me._serviceitem = False
            Else
                Me._serviceitem = CBool(val)
            End If
        End If
        If dict.TryGetValue("paidby_name", val) Then
            If val Is DBNull.Value Then
                Me._paidby_name = Nothing
            Else
                Me._paidby_name = CStr(val)
            End If
        End If
        If dict.TryGetValue("custom_bool_1", val) Then
            If val Is DBNull.Value Then
                Me._custom_bool_1 = False
            Else
                Me._custom_bool_1 = CBool(val)
            End If
        End If
        If dict.TryGetValue("custom_bool_2", val) Then
            If val Is DBNull.Value Then
                Me._custom_bool_2 = False
            Else
                Me._custom_bool_2 = CBool(val)
            End If
        End If
        If dict.TryGetValue("custom_str_1", val) Then
            If val Is DBNull.Value Then
                Me._custom_str_1 = Nothing
            Else
                Me._custom_str_1 = CStr(val)
            End If
        End If
        If dict.TryGetValue("custom_str_2", val) Then
            If val Is DBNull.Value Then
                Me._custom_str_2 = Nothing
            Else
                Me._custom_str_2 = CStr(val)
            End If
        End If
        If dict.TryGetValue("custom_str_3", val) Then
            If val Is DBNull.Value Then
                Me._custom_str_3 = Nothing
            Else
                Me._custom_str_3 = CStr(val)
            End If
        End If
        If dict.TryGetValue("custom_str_4", val) Then
            If val Is DBNull.Value Then
                Me._custom_str_4 = Nothing
            Else
                Me._custom_str_4 = CStr(val)
            End If
        End If
        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                Me._auditno = Nothing
            Else
                Me._auditno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("faultdescription", val) Then
            If val Is DBNull.Value Then
                Me._faultdescription = Nothing
            Else
                Me._faultdescription = CStr(val)
            End If
        End If
        If dict.TryGetValue("memo", val) Then
            If val Is DBNull.Value Then
                Me._memo = Nothing
            Else
                Me._memo = CStr(val)
            End If
        End If
        If dict.TryGetValue("jobtype_description", val) Then
            If val Is DBNull.Value Then
                Me._jobtype_description = Nothing
            Else
                Me._jobtype_description = CStr(val)
            End If
        End If
        If dict.TryGetValue("jobstatus_description", val) Then
            If val Is DBNull.Value Then
                Me._jobstatus_description = Nothing
            Else
                Me._jobstatus_description = CStr(val)
            End If
        End If
        If dict.TryGetValue("timepromised", val) Then
            If val Is DBNull.Value Then
                Me._timepromised = Nothing
            Else
                Me._timepromised = CType(val, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("is_deposit_paid", val) Then
            If val Is DBNull.Value Then
                Me._is_deposit_paid = False
            Else
                Me._is_deposit_paid = CBool(val)
            End If
        End If
        If dict.TryGetValue("deposit_amount_paid", val) Then
            If val Is DBNull.Value Then
                Me._deposit_amount_paid = Nothing
            Else
                Me._deposit_amount_paid = CDec(val)
            End If
        End If
        If dict.TryGetValue("is_comeback", val) Then
            If val Is DBNull.Value Then
                Me._is_comeback = False
            Else
                Me._is_comeback = CBool(val)
            End If
        End If
        If dict.TryGetValue("comeback_of_jobno", val) Then
            If val Is DBNull.Value Then
                Me._comeback_of_jobno = Nothing
            Else
                Me._comeback_of_jobno = CType(val, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("purchaseordernos", val) Then
            If val Is DBNull.Value Then
                Me._purchaseordernos = Nothing
            Else
                Me._purchaseordernos = CStr(val)
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(68)
        ret("jobno") = Me._jobno
        ret("datein") = Me._datein
        ret("datecompleted") = Me._datecompleted
        ret("datestart") = Me._datestart
        ret("contact") = Me._contact
        ret("name") = Me._name
        ret("initial") = Me._initial
        ret("custno") = Me._custno
        ret("jobcardtype") = Me._jobcardtype
        ret("jobcardtypedesc") = Me._jobcardtypedesc
        ret("completed") = Me._completed
        ret("aktief") = Me._aktief
        ret("cancelled") = Me._cancelled
        ret("invoiceno") = Me._invoiceno
        ret("employeeno") = Me._employeeno
        ret("technicianno") = Me._technicianno
        ret("empcode_tech") = Me._empcode_tech
        ret("empcode_rep") = Me._empcode_rep
        ret("is_ready_for_collection") = Me._is_ready_for_collection
        ret("quoteno") = Me._quoteno
        ret("unitprice_exc") = Me._unitprice_exc
        ret("unitprice_inc") = Me._unitprice_inc
        ret("linetotal_exc") = Me._linetotal_exc
        ret("linetotal_inc") = Me._linetotal_inc
        ret("quantity") = Me._quantity
        ret("costprice") = Me._costprice
        ret("costprice_ext") = Me._costprice_ext
        ret("stockno") = Me._stockno
        ret("avecopr") = Me._avecopr
        ret("avecopr_ext") = Me._avecopr_ext
        ret("description1") = Me._description1
        ret("stcode") = Me._stcode
        ret("stock_reserved") = Me._stock_reserved
        ret("stock_available") = Me._stock_available
        ret("onorder") = Me._onorder
        ret("instock") = Me._instock
        ret("jc_equipno") = Me._jc_equipno
        ret("jc_equip_itemcode") = Me._jc_equip_itemcode
        ret("jc_equip_descr") = Me._jc_equip_descr
        ret("jc_equip_model") = Me._jc_equip_model
        ret("jc_equip_make") = Me._jc_equip_make
        ret("branch_name") = Me._branch_name
        ret("grossprofit") = Me._grossprofit
        ret("detail_equipmentno") = Me._detail_equipmentno
        ret("detail_equip_itemcode") = Me._detail_equip_itemcode
        ret("detail_equip_descr") = Me._detail_equip_descr
        ret("project_name") = Me._project_name
        ret("stock_group_displaytext") = Me._stock_group_displaytext
        ret("counterreading") = Me._counterreading
        ret("serviceitem") = Me._serviceitem
        ret("paidby_name") = Me._paidby_name
        ret("custom_bool_1") = Me._custom_bool_1
        ret("custom_bool_2") = Me._custom_bool_2
        ret("custom_str_1") = Me._custom_str_1
        ret("custom_str_2") = Me._custom_str_2
        ret("custom_str_3") = Me._custom_str_3
        ret("custom_str_4") = Me._custom_str_4
        ret("auditno") = Me._auditno
        ret("faultdescription") = Me._faultdescription
        ret("memo") = Me._memo
        ret("jobtype_description") = Me._jobtype_description
        ret("jobstatus_description") = Me._jobstatus_description
        ret("timepromised") = Me._timepromised
        ret("is_deposit_paid") = Me._is_deposit_paid
        ret("deposit_amount_paid") = Me._deposit_amount_paid
        ret("is_comeback") = Me._is_comeback
        ret("comeback_of_jobno") = Me._comeback_of_jobno
        ret("purchaseordernos") = Me._purchaseordernos
        Return ret
    End Function

    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("jobno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jobno = Nothing
            Else
                Me._jobno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("datein", idx) Then
            If reader.IsDBNull(idx) Then
                Me._datein = Nothing
            Else
                Me._datein = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("datecompleted", idx) Then
            If reader.IsDBNull(idx) Then
                Me._datecompleted = Nothing
            Else
                Me._datecompleted = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("datestart", idx) Then
            If reader.IsDBNull(idx) Then
                Me._datestart = Nothing
            Else
                Me._datestart = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("contact", idx) Then
            If reader.IsDBNull(idx) Then
                Me._contact = Nothing
            Else
                Me._contact = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._name = Nothing
            Else
                Me._name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("initial", idx) Then
            If reader.IsDBNull(idx) Then
                Me._initial = Nothing
            Else
                Me._initial = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custno = Nothing
            Else
                Me._custno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("jobcardtype", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jobcardtype = Nothing
            Else
                Me._jobcardtype = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jobcardtypedesc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jobcardtypedesc = Nothing
            Else
                Me._jobcardtypedesc = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("completed", idx) Then
            If reader.IsDBNull(idx) Then
                Me._completed = Nothing
            Else
                Me._completed = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("aktief", idx) Then
            If reader.IsDBNull(idx) Then
                Me._aktief = Nothing
            Else
                Me._aktief = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("cancelled", idx) Then
            If reader.IsDBNull(idx) Then
                Me._cancelled = Nothing
            Else
                Me._cancelled = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("invoiceno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._invoiceno = Nothing
            Else
                Me._invoiceno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("employeeno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._employeeno = Nothing
            Else
                Me._employeeno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("technicianno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._technicianno = Nothing
            Else
                Me._technicianno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("empcode_tech", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empcode_tech = Nothing
            Else
                Me._empcode_tech = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("empcode_rep", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empcode_rep = Nothing
            Else
                Me._empcode_rep = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("is_ready_for_collection", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_ready_for_collection = Nothing
            Else
                Me._is_ready_for_collection = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("quoteno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._quoteno = Nothing
            Else
                Me._quoteno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("unitprice_exc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._unitprice_exc = Nothing
            Else
                Me._unitprice_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("unitprice_inc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._unitprice_inc = Nothing
            Else
                Me._unitprice_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("linetotal_exc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._linetotal_exc = Nothing
            Else
                Me._linetotal_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("linetotal_inc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._linetotal_inc = Nothing
            Else
                Me._linetotal_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("quantity", idx) Then
            If reader.IsDBNull(idx) Then
                Me._quantity = Nothing
            Else
                Me._quantity = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("costprice", idx) Then
            If reader.IsDBNull(idx) Then
                Me._costprice = Nothing
            Else
                Me._costprice = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("costprice_ext", idx) Then
            If reader.IsDBNull(idx) Then
                Me._costprice_ext = Nothing
            Else
                Me._costprice_ext = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stockno = Nothing
            Else
                Me._stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("avecopr", idx) Then
            If reader.IsDBNull(idx) Then
                Me._avecopr = Nothing
            Else
                Me._avecopr = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("avecopr_ext", idx) Then
            If reader.IsDBNull(idx) Then
                Me._avecopr_ext = Nothing
            Else
                Me._avecopr_ext = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("description1", idx) Then
            If reader.IsDBNull(idx) Then
                Me._description1 = Nothing
            Else
                Me._description1 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stcode = Nothing
            Else
                Me._stcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("stock_reserved", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stock_reserved = Nothing
            Else
                Me._stock_reserved = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("stock_available", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stock_available = Nothing
            Else
                Me._stock_available = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("onorder", idx) Then
            If reader.IsDBNull(idx) Then
                Me._onorder = Nothing
            Else
                Me._onorder = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("instock", idx) Then
            If reader.IsDBNull(idx) Then
                Me._instock = Nothing
            Else
                Me._instock = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("jc_equipno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jc_equipno = Nothing
            Else
                Me._jc_equipno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("jc_equip_itemcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jc_equip_itemcode = Nothing
            Else
                Me._jc_equip_itemcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jc_equip_descr", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jc_equip_descr = Nothing
            Else
                Me._jc_equip_descr = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jc_equip_model", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jc_equip_model = Nothing
            Else
                Me._jc_equip_model = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jc_equip_make", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jc_equip_make = Nothing
            Else
                Me._jc_equip_make = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("branch_name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._branch_name = Nothing
            Else
                Me._branch_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("grossprofit", idx) Then
            If reader.IsDBNull(idx) Then
                Me._grossprofit = Nothing
            Else
                Me._grossprofit = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("detail_equipmentno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._detail_equipmentno = Nothing
            Else
                Me._detail_equipmentno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("detail_equip_itemcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._detail_equip_itemcode = Nothing
            Else
                Me._detail_equip_itemcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("detail_equip_descr", idx) Then
            If reader.IsDBNull(idx) Then
                Me._detail_equip_descr = Nothing
            Else
                Me._detail_equip_descr = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("project_name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._project_name = Nothing
            Else
                Me._project_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("stock_group_displaytext", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stock_group_displaytext = Nothing
            Else
                Me._stock_group_displaytext = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("counterreading", idx) Then
            If reader.IsDBNull(idx) Then
                Me._counterreading = Nothing
            Else
                Me._counterreading = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("serviceitem", idx) Then
            If reader.IsDBNull(idx) Then
                Me._serviceitem = Nothing
            Else
                Me._serviceitem = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("paidby_name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._paidby_name = Nothing
            Else
                Me._paidby_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool_1", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_bool_1 = Nothing
            Else
                Me._custom_bool_1 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool_2", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_bool_2 = Nothing
            Else
                Me._custom_bool_2 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_str_1", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_str_1 = Nothing
            Else
                Me._custom_str_1 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("custom_str_2", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_str_2 = Nothing
            Else
                Me._custom_str_2 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("custom_str_3", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_str_3 = Nothing
            Else
                Me._custom_str_3 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("custom_str_4", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_str_4 = Nothing
            Else
                Me._custom_str_4 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._auditno = Nothing
            Else
                Me._auditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("faultdescription", idx) Then
            If reader.IsDBNull(idx) Then
                Me._faultdescription = Nothing
            Else
                Me._faultdescription = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("memo", idx) Then
            If reader.IsDBNull(idx) Then
                Me._memo = Nothing
            Else
                Me._memo = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jobtype_description", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jobtype_description = Nothing
            Else
                Me._jobtype_description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jobstatus_description", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jobstatus_description = Nothing
            Else
                Me._jobstatus_description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("timepromised", idx) Then
            If reader.IsDBNull(idx) Then
                Me._timepromised = Nothing
            Else
                Me._timepromised = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("is_deposit_paid", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_deposit_paid = Nothing
            Else
                Me._is_deposit_paid = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("deposit_amount_paid", idx) Then
            If reader.IsDBNull(idx) Then
                Me._deposit_amount_paid = Nothing
            Else
                Me._deposit_amount_paid = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("is_comeback", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_comeback = Nothing
            Else
                Me._is_comeback = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("comeback_of_jobno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._comeback_of_jobno = Nothing
            Else
                Me._comeback_of_jobno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("purchaseordernos", idx) Then
            If reader.IsDBNull(idx) Then
                Me._purchaseordernos = Nothing
            Else
                Me._purchaseordernos = reader.GetString(idx)
            End If
        End If
    End Sub

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            Return <sql><![CDATA[with PORDERS4JOBS as (
select 
jobcardno,list(orderno) as purchaseordernos
FROM
(
select orderno,JOBCARDNO from ST_ORDER where JOBCARDNO is not null
UNION ALL
select ST_ORDER_DETAIL.ORDERNO,St_Order_Lnkdetailjobcard.JOBCARDNO from St_Order_Lnkdetailjobcard inner join ST_ORDER_DETAIL on (St_Order_Lnkdetailjobcard.ORDERDETAILNO = ST_ORDER_DETAIL.ORDERDETAILNO)
)
GROUP BY jobcardno
)

SELECT
  JOBCARD.JOBNO,
  JOBCARD.DATEIN,   
  JOBCARD.DATECOMPLETED,    
  jobcard.DATESTART,
  JOBCARD.CONTACT,
  DBMASTER.NAME,
  DBMASTER.INITIAL,
  JOBCARD.CUSTNO,
  JOBCARD.JOBCARDTYPE,
  CASE WHEN JOBCARD.JOBCARDTYPE = 'C' THEN 'Cash' WHEN JOBCARD.JOBCARDTYPE = 'A' THEN 'Account' WHEN JOBCARD.JOBCARDTYPE = 'I' THEN 'Internal' ELSE 'UNKNOWN' END AS JobCardTypeDesc,
  JOBCARD.COMPLETED,
  JOBCARD.AKTIEF,
  JOBCARD.CANCELLED,
  JOBCARD.INVOICENO,
  JOBCARD.EMPLOYEENO,
  JOBCARD.TECHNICIANNO,
  EMP_TECH.EMPCODE AS empcode_tech,
  EMP_REP.EMPCODE AS empcode_rep,
  JOBCARD.IS_READY_FOR_COLLECTION,
  JOBCARD.QUOTENO,
  JOBDETAILS.UNITPRICE_EXC,
  JOBDETAILS.UNITPRICE_INC,
  JOBDETAILS.LINETOTAL_EXC,
  JOBDETAILS.LINETOTAL_INC,
  JOBDETAILS.QUANTITY,   
  JOBDETAILS.COSTPRICE,
  JOBDETAILS.COSTPRICE*cast(JOBDETAILS.QUANTITY as double precision) as costprice_ext,
  STMASTER.STOCKNO,
  STMASTER.AVECOPR,
  STMASTER.AVECOPR*cast(JOBDETAILS.QUANTITY as double precision) as avecopr_ext,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  STMASTER.STOCK_RESERVED,
  STMASTER.STOCK_AVAILABLE,
  STMASTER.ONORDER,
  STMASTER.INSTOCK,
  JOBCARD.CUSTOMERSERVICEITEMNO as jc_equipno,
  jc_equipment.ITEMCODE as jc_equip_itemcode,
  jc_equipment.description as jc_equip_descr,                 
  jc_equipment.MODEL as jc_equip_model,
  jc_equipment.make as jc_equip_make,  
  C_BRANCHES.BRANCH_NAME,
  JOBDETAILS.LINETOTAL_EXC - (JOBDETAILS.COSTPRICE*cast(JOBDETAILS.QUANTITY as double precision)) as grossprofit,
  JOBDETAILS.CUSTOMEREQUIPMENTNO as detail_equipmentno,
  detail_equipment.itemcode as detail_equip_itemcode,
  detail_equipment.description as detail_equip_descr,                  
  C_PROJECTS.PROJECT_NAME,
  STGROUPS.DISPLAY_TEXT as stock_group_displaytext,
  JOBCARD.COUNTERREADING,
  STMASTER.SERVICEITEM,
  paidby.NAME as paidby_name,
  JOBCARD.CUSTOM_BOOL_1,
  JOBCARD.CUSTOM_BOOL_2,
  JOBCARD.CUSTOM_STR_1,
  JOBCARD.CUSTOM_STR_2,
  JOBCARD.CUSTOM_STR_3,
  JOBCARD.CUSTOM_STR_4,
  coalesce(jobcard.auditno,inv_invoice.auditno) as auditno,
  cast(substring(jobcard.note1 from 1 for 500) as varchar(500)) as faultdescription,
  cast(SUBSTRING(JOBCARD.MEMO FROM 1 FOR 3200) as VARCHAR(3200)) as memo,
  Jobtypes.DESCRIPTION as jobtype_description,
  JOBSTATUS.DESCRIPTION AS jobstatus_description,
  JOBCARD.TIMEPROMISED,
  JOBCARD.IS_DEPOSIT_PAID,
  JOBCARD.DEPOSIT_AMOUNT_PAID,     
  iif(JOBCARD.COMEBACK_OF is null,0,1) as is_comeback,
  JOBCARD.COMEBACK_OF as COMEBACK_OF_JOBNO,
  PORDERS4JOBS.purchaseordernos
  
FROM
  JOBCARD
  LEFT JOIN DBMASTER ON JOBCARD.CUSTNO = DBMASTER.CUSTNO 
  left join dbmaster as paidby on paidby.custno = DBMASTER.PAIDBYNO
  LEFT JOIN EMPLOYEES EMP_TECH ON JOBCARD.TECHNICIANNO = EMP_TECH.EMPNO
  LEFT JOIN EMPLOYEES EMP_REP ON JOBCARD.EMPLOYEENO = EMP_REP.EMPNO
  LEFT JOIN DB_SERVICEITEMS as jc_equipment ON JOBCARD.CUSTOMERSERVICEITEMNO = jc_equipment.SERVICEITEMNO
  LEFT JOIN C_BRANCHES ON C_BRANCHES.BRANCHNO = JOBCARD.BRANCHNO 
  LEFT JOIN C_PROJECTS ON JOBCARD.PROJECTNO = C_PROJECTS.PROJECTNO
  left join inv_invoice on inv_invoice.invoiceno = JOBCARD.INVOICENO
  left join Jobtypes on Jobtypes.typeno = JOBCARD.TYPENO  
  LEFT JOIN JOBSTATUS ON JOBCARD.STATUSNO = JOBSTATUS.STATUSNO
  left join PORDERS4JOBS on PORDERS4JOBS.jobcardno = jobcard.jobno
  LEFT JOIN JOBDETAILS ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
  LEFT JOIN STMASTER ON JOBDETAILS.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STGROUPS on STGROUPS.groupno = stmaster.groupno 
  LEFT JOIN DB_SERVICEITEMS as detail_equipment ON JOBDETAILS.CUSTOMEREQUIPMENTNO = detail_equipment.SERVICEITEMNO]]></sql>.Value
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Return <sql><![CDATA[SELECT count(*) FROM (with PORDERS4JOBS as (
select 
jobcardno,list(orderno) as purchaseordernos
FROM
(
select orderno,JOBCARDNO from ST_ORDER where JOBCARDNO is not null
UNION ALL
select ST_ORDER_DETAIL.ORDERNO,St_Order_Lnkdetailjobcard.JOBCARDNO from St_Order_Lnkdetailjobcard inner join ST_ORDER_DETAIL on (St_Order_Lnkdetailjobcard.ORDERDETAILNO = ST_ORDER_DETAIL.ORDERDETAILNO)
)
GROUP BY jobcardno
)

SELECT
  JOBCARD.JOBNO,
  JOBCARD.DATEIN,   
  JOBCARD.DATECOMPLETED,    
  jobcard.DATESTART,
  JOBCARD.CONTACT,
  DBMASTER.NAME,
  DBMASTER.INITIAL,
  JOBCARD.CUSTNO,
  JOBCARD.JOBCARDTYPE,
  CASE WHEN JOBCARD.JOBCARDTYPE = 'C' THEN 'Cash' WHEN JOBCARD.JOBCARDTYPE = 'A' THEN 'Account' WHEN JOBCARD.JOBCARDTYPE = 'I' THEN 'Internal' ELSE 'UNKNOWN' END AS JobCardTypeDesc,
  JOBCARD.COMPLETED,
  JOBCARD.AKTIEF,
  JOBCARD.CANCELLED,
  JOBCARD.INVOICENO,
  JOBCARD.EMPLOYEENO,
  JOBCARD.TECHNICIANNO,
  EMP_TECH.EMPCODE AS empcode_tech,
  EMP_REP.EMPCODE AS empcode_rep,
  JOBCARD.IS_READY_FOR_COLLECTION,
  JOBCARD.QUOTENO,
  JOBDETAILS.UNITPRICE_EXC,
  JOBDETAILS.UNITPRICE_INC,
  JOBDETAILS.LINETOTAL_EXC,
  JOBDETAILS.LINETOTAL_INC,
  JOBDETAILS.QUANTITY,   
  JOBDETAILS.COSTPRICE,
  JOBDETAILS.COSTPRICE*cast(JOBDETAILS.QUANTITY as double precision) as costprice_ext,
  STMASTER.STOCKNO,
  STMASTER.AVECOPR,
  STMASTER.AVECOPR*cast(JOBDETAILS.QUANTITY as double precision) as avecopr_ext,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  STMASTER.STOCK_RESERVED,
  STMASTER.STOCK_AVAILABLE,
  STMASTER.ONORDER,
  STMASTER.INSTOCK,
  JOBCARD.CUSTOMERSERVICEITEMNO as jc_equipno,
  jc_equipment.ITEMCODE as jc_equip_itemcode,
  jc_equipment.description as jc_equip_descr,                 
  jc_equipment.MODEL as jc_equip_model,
  jc_equipment.make as jc_equip_make,  
  C_BRANCHES.BRANCH_NAME,
  JOBDETAILS.LINETOTAL_EXC - (JOBDETAILS.COSTPRICE*cast(JOBDETAILS.QUANTITY as double precision)) as grossprofit,
  JOBDETAILS.CUSTOMEREQUIPMENTNO as detail_equipmentno,
  detail_equipment.itemcode as detail_equip_itemcode,
  detail_equipment.description as detail_equip_descr,                  
  C_PROJECTS.PROJECT_NAME,
  STGROUPS.DISPLAY_TEXT as stock_group_displaytext,
  JOBCARD.COUNTERREADING,
  STMASTER.SERVICEITEM,
  paidby.NAME as paidby_name,
  JOBCARD.CUSTOM_BOOL_1,
  JOBCARD.CUSTOM_BOOL_2,
  JOBCARD.CUSTOM_STR_1,
  JOBCARD.CUSTOM_STR_2,
  JOBCARD.CUSTOM_STR_3,
  JOBCARD.CUSTOM_STR_4,
  coalesce(jobcard.auditno,inv_invoice.auditno) as auditno,
  cast(substring(jobcard.note1 from 1 for 500) as varchar(500)) as faultdescription,
  cast(SUBSTRING(JOBCARD.MEMO FROM 1 FOR 3200) as VARCHAR(3200)) as memo,
  Jobtypes.DESCRIPTION as jobtype_description,
  JOBSTATUS.DESCRIPTION AS jobstatus_description,
  JOBCARD.TIMEPROMISED,
  JOBCARD.IS_DEPOSIT_PAID,
  JOBCARD.DEPOSIT_AMOUNT_PAID,     
  iif(JOBCARD.COMEBACK_OF is null,0,1) as is_comeback,
  JOBCARD.COMEBACK_OF as COMEBACK_OF_JOBNO,
  PORDERS4JOBS.purchaseordernos
  
FROM
  JOBCARD
  LEFT JOIN DBMASTER ON JOBCARD.CUSTNO = DBMASTER.CUSTNO 
  left join dbmaster as paidby on paidby.custno = DBMASTER.PAIDBYNO
  LEFT JOIN EMPLOYEES EMP_TECH ON JOBCARD.TECHNICIANNO = EMP_TECH.EMPNO
  LEFT JOIN EMPLOYEES EMP_REP ON JOBCARD.EMPLOYEENO = EMP_REP.EMPNO
  LEFT JOIN DB_SERVICEITEMS as jc_equipment ON JOBCARD.CUSTOMERSERVICEITEMNO = jc_equipment.SERVICEITEMNO
  LEFT JOIN C_BRANCHES ON C_BRANCHES.BRANCHNO = JOBCARD.BRANCHNO 
  LEFT JOIN C_PROJECTS ON JOBCARD.PROJECTNO = C_PROJECTS.PROJECTNO
  left join inv_invoice on inv_invoice.invoiceno = JOBCARD.INVOICENO
  left join Jobtypes on Jobtypes.typeno = JOBCARD.TYPENO  
  LEFT JOIN JOBSTATUS ON JOBCARD.STATUSNO = JOBSTATUS.STATUSNO
  left join PORDERS4JOBS on PORDERS4JOBS.jobcardno = jobcard.jobno
  LEFT JOIN JOBDETAILS ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
  LEFT JOIN STMASTER ON JOBDETAILS.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STGROUPS on STGROUPS.groupno = stmaster.groupno 
  LEFT JOIN DB_SERVICEITEMS as detail_equipment ON JOBDETAILS.CUSTOMEREQUIPMENTNO = detail_equipment.SERVICEITEMNO)]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
