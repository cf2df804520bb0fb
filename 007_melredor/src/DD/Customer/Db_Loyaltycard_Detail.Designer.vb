Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Customer
<Serializable> _
<DataContract> _
Public Class Db_Loyaltycard_Detail 
    Inherits DDbase

#Region "DDBASE"
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "DB_LOYALTYCARD_DETAIL"
        End Get
    End Property
     
    <IgnoreDataMember> _
    Public Overrides Property __primarykey As Object
        Get
            Return loyaltycard_detailno
        End Get
        Set(value As Object)
            loyaltycard_detailno = CInt(value)
        End Set
    End Property
     
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "loyaltycard_detailno"
        End Get
    End Property
     
#End Region
    
#Region "Primary Key"
    Public ReadOnly Property loyaltycard_detailno_NiceID As String
        Get
            Return loyaltycard_detailno.ToString
        End Get
    End Property
#End Region

#Region "Fields"
   
    Private _loyaltycard_detailno As Integer
    <DataMember> _
    Public Overridable Property loyaltycard_detailno() As Integer
        Get
            Return _loyaltycard_detailno
        End Get
        Set(ByVal value As  Integer)
            Dim propswrite As Boolean = False
            value = CType(PropertyModify("loyaltycard_detailno", value), Integer)
            If _loyaltycard_detailno <> value Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            _loyaltycard_detailno = value
            PropertyHasChanged("loyaltycard_detailno")
        End Set
    End Property
    
    Private _customerno As Integer?
    <DataMember> _
    Public Overridable Property customerno() As Integer?
        Get
            Return _customerno
        End Get
        Set(ByVal value As  Integer?)
            If Not value.HasValue OrElse value = 0 Then value = Nothing
            Dim propswrite As Boolean = False
            value = CType(PropertyModify("customerno", value), Integer?)
            If Not value.HasValue Then
                If _customerno.HasValue Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_customerno) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Db_Loyaltycard_Detail]", value))
            _Customer = Nothing
            _customerno = value
            PropertyHasChanged("customerno")
        End Set
    End Property
    
    Private _Customer As Global.melredor.Customer.Dbmaster = Nothing
    <Browsable(True)> _
    <IgnoreDataMember> _
    <JsonIgnore> _
    Public Overridable ReadOnly Property Customer() As Global.melredor.Customer.Dbmaster
        Get
            If Not _customerno.HasValue Then Return Nothing
            If _Customer Is Nothing Then
                If __AutoLoad Then
                    loadCustomer()
                Else
                    Throw New Exception("Attempted to access Customer before calling loadCustomer [DBMASTER]")
                End If
            End If
            Return _Customer
        End Get
    End Property
    Public ReadOnly Property customerno_NiceID As String
        Get
            If Not customerno.HasValue Then Return Nothing
            Dim _x As Integer? = customerno
            Return _x.ToString
        End Get
    End Property
    
    Public Function isloadedCustomer() As Boolean
        If _Customer Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadCustomer()
        _Customer = Nothing
    End Sub
    
    Public Sub loadCustomer(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx1 As MelreDorContext = _ddx
        If _ddx1 Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCustomer")
            End If
        End If
        If Not _customerno.HasValue Then
            _Customer = Nothing
            Exit Sub
        End If
        If _Customer IsNot Nothing Then
            If Not reload Then
                If (_Customer Is Nothing OrElse _Customer.__primarykey <> _customerno) Then
                    GoTo DoLoad
                Else
                    GoTo PostLoad
                End If
            End If
        End If
DoLoad:
        If cached Then
            _Customer = _ddx1.LoadCached(Of Global.melredor.Customer.Dbmaster)(_customerno)
        Else
            _Customer = _ddx1.Load(Of Global.melredor.Customer.Dbmaster)(_customerno)
        End If
PostLoad:
    End Sub
    
    Public Sub setCustomer(ob As Global.melredor.Customer.Dbmaster)
        Dim changed As Boolean
        If isloadedCustomer Then
            If CObj(Customer) IsNot CObj(ob) Then
                changed = True
            Else 
                changed = False
            End If
        Else 
            changed = True
        End If
        
        _Customer = ob
        If ob Is Nothing Then
            _customerno = Nothing
        
        ElseIf _customerno.HasValue AndAlso _customerno = CObj(ob).__primarykey Then
            changed = False
        Else
            _customerno = Convert.ToInt32(CObj(ob).__primarykey)
            changed = True
        End If
         
        If changed Then
        PropertyHasChanged("customerno")
        End If
    End Sub
    
    Private _datum As Date?
    <DataMember> _
    Public Overridable Property datum() As Date?
        Get
            Return _datum
        End Get
        Set(ByVal value As  Date?)
Dim propswrite As Boolean = False
            value = CType(PropertyModify("datum", value), Date?)
            If Not value.HasValue Then
                If _datum.HasValue Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_datum) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            _datum = value
            PropertyHasChanged("datum")
        End Set
    End Property
    
    Private _invoiceno As Integer?
    <DataMember> _
    Public Overridable Property invoiceno() As Integer?
        Get
            Return _invoiceno
        End Get
        Set(ByVal value As  Integer?)
            If Not value.HasValue OrElse value = 0 Then value = Nothing
            Dim propswrite As Boolean = False
            value = CType(PropertyModify("invoiceno", value), Integer?)
            If Not value.HasValue Then
                If _invoiceno.HasValue Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_invoiceno) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Db_Loyaltycard_Detail]", value))
            _Invoice = Nothing
            _invoiceno = value
            PropertyHasChanged("invoiceno")
        End Set
    End Property
    
    Private _Invoice As Global.melredor.Invoice.Inv_Invoice = Nothing
    <Browsable(True)> _
    <IgnoreDataMember> _
    <JsonIgnore> _
    Public Overridable ReadOnly Property Invoice() As Global.melredor.Invoice.Inv_Invoice
        Get
            If Not _invoiceno.HasValue Then Return Nothing
            If _Invoice Is Nothing Then
                If __AutoLoad Then
                    loadInvoice()
                Else
                    Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
                End If
            End If
            Return _Invoice
        End Get
    End Property
    Public ReadOnly Property invoiceno_NiceID As String
        Get
            If Not invoiceno.HasValue Then Return Nothing
            Dim _x As Integer? = invoiceno
            Return _x.ToString
        End Get
    End Property
    
    Public Function isloadedInvoice() As Boolean
        If _Invoice Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadInvoice()
        _Invoice = Nothing
    End Sub
    
    Public Sub loadInvoice(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx1 As MelreDorContext = _ddx
        If _ddx1 Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadInvoice")
            End If
        End If
        If Not _invoiceno.HasValue Then
            _Invoice = Nothing
            Exit Sub
        End If
        If _Invoice IsNot Nothing Then
            If Not reload Then
                If (_Invoice Is Nothing OrElse _Invoice.__primarykey <> _invoiceno) Then
                    GoTo DoLoad
                Else
                    GoTo PostLoad
                End If
            End If
        End If
DoLoad:
        If cached Then
            _Invoice = _ddx1.LoadCached(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
        Else
            _Invoice = _ddx1.Load(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
        End If
PostLoad:
    End Sub
    
    Public Sub setInvoice(ob As Global.melredor.Invoice.Inv_Invoice)
        Dim changed As Boolean
        If isloadedInvoice Then
            If CObj(Invoice) IsNot CObj(ob) Then
                changed = True
            Else 
                changed = False
            End If
        Else 
            changed = True
        End If
        
        _Invoice = ob
        If ob Is Nothing Then
            _invoiceno = Nothing
        
        ElseIf _invoiceno.HasValue AndAlso _invoiceno = CObj(ob).__primarykey Then
            changed = False
        Else
            _invoiceno = Convert.ToInt32(CObj(ob).__primarykey)
            changed = True
        End If
         
        If changed Then
        PropertyHasChanged("invoiceno")
        End If
    End Sub
    
    Private _invoice_amount As Decimal
    <DataMember> _
    Public Overridable Property invoice_amount() As Decimal
        Get
            Return _invoice_amount
        End Get
        Set(ByVal value As  Decimal)
Dim propswrite As Boolean = False
            If value > MaxValuePrecisionScale(12, 2)
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2)
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = CType(PropertyModify("invoice_amount", value), Decimal)
            If _invoice_amount <> value Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            _invoice_amount = value
            PropertyHasChanged("invoice_amount")
        End Set
    End Property
    
    Private _points As Decimal
    <DataMember> _
    Public Overridable Property points() As Decimal
        Get
            Return _points
        End Get
        Set(ByVal value As  Decimal)
Dim propswrite As Boolean = False
            If value > MaxValuePrecisionScale(12, 2)
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2)
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = CType(PropertyModify("points", value), Decimal)
            If _points <> value Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            _points = value
            PropertyHasChanged("points")
        End Set
    End Property
    
    Private _auditno As Integer?
    <DataMember> _
    Public Overridable Property auditno() As Integer?
        Get
            Return _auditno
        End Get
        Set(ByVal value As  Integer?)
            If Not value.HasValue OrElse value = 0 Then value = Nothing
            Dim propswrite As Boolean = False
            value = CType(PropertyModify("auditno", value), Integer?)
            If Not value.HasValue Then
                If _auditno.HasValue Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_auditno) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Audit_Trail)(value) Then Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Db_Loyaltycard_Detail]", value))
            _Audit = Nothing
            _auditno = value
            PropertyHasChanged("auditno")
        End Set
    End Property
    
    Private _Audit As Global.melredor.Common.C_Audit_Trail = Nothing
    <Browsable(True)> _
    <IgnoreDataMember> _
    <JsonIgnore> _
    Public Overridable ReadOnly Property Audit() As Global.melredor.Common.C_Audit_Trail
        Get
            If Not _auditno.HasValue Then Return Nothing
            If _Audit Is Nothing Then
                If __AutoLoad Then
                    loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return _Audit
        End Get
    End Property
    Public ReadOnly Property auditno_NiceID As String
        Get
            If Not auditno.HasValue Then Return Nothing
            Dim _x As Integer? = auditno
            Return _x.ToString
        End Get
    End Property
    
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadAudit()
        _Audit = Nothing
    End Sub
    
    Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx1 As MelreDorContext = _ddx
        If _ddx1 Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If
        End If
        If Not _auditno.HasValue Then
            _Audit = Nothing
            Exit Sub
        End If
        If _Audit IsNot Nothing Then
            If Not reload Then
                If (_Audit Is Nothing OrElse _Audit.__primarykey <> _auditno) Then
                    GoTo DoLoad
                Else
                    GoTo PostLoad
                End If
            End If
        End If
DoLoad:
        If cached Then
            _Audit = _ddx1.LoadCached(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        Else
            _Audit = _ddx1.Load(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        End If
PostLoad:
    End Sub
    
    Public Sub setAudit(ob As Global.melredor.Common.C_Audit_Trail)
        Dim changed As Boolean
        If isloadedAudit Then
            If CObj(Audit) IsNot CObj(ob) Then
                changed = True
            Else 
                changed = False
            End If
        Else 
            changed = True
        End If
        
        _Audit = ob
        If ob Is Nothing Then
            _auditno = Nothing
        
        ElseIf _auditno.HasValue AndAlso _auditno = CObj(ob).__primarykey Then
            changed = False
        Else
            _auditno = Convert.ToInt32(CObj(ob).__primarykey)
            changed = True
        End If
         
        If changed Then
        PropertyHasChanged("auditno")
        End If
    End Sub
    
    Private _repno As Integer?
    <DataMember> _
    Public Overridable Property repno() As Integer?
        Get
            Return _repno
        End Get
        Set(ByVal value As  Integer?)
            If Not value.HasValue OrElse value = 0 Then value = Nothing
            Dim propswrite As Boolean = False
            value = CType(PropertyModify("repno", value), Integer?)
            If Not value.HasValue Then
                If _repno.HasValue Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_repno) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Db_Loyaltycard_Detail]", value))
            _Rep = Nothing
            _repno = value
            PropertyHasChanged("repno")
        End Set
    End Property
    
    Private _Rep As Global.melredor.Employee.Employees = Nothing
    <Browsable(True)> _
    <IgnoreDataMember> _
    <JsonIgnore> _
    Public Overridable ReadOnly Property Rep() As Global.melredor.Employee.Employees
        Get
            If Not _repno.HasValue Then Return Nothing
            If _Rep Is Nothing Then
                If __AutoLoad Then
                    loadRep()
                Else
                    Throw New Exception("Attempted to access Rep before calling loadRep [EMPLOYEES]")
                End If
            End If
            Return _Rep
        End Get
    End Property
    Public ReadOnly Property repno_NiceID As String
        Get
            If Not repno.HasValue Then Return Nothing
            Dim _x As Integer? = repno
            Return _x.ToString
        End Get
    End Property
    
    Public Function isloadedRep() As Boolean
        If _Rep Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadRep()
        _Rep = Nothing
    End Sub
    
    Public Sub loadRep(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx1 As MelreDorContext = _ddx
        If _ddx1 Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadRep")
            End If
        End If
        If Not _repno.HasValue Then
            _Rep = Nothing
            Exit Sub
        End If
        If _Rep IsNot Nothing Then
            If Not reload Then
                If (_Rep Is Nothing OrElse _Rep.__primarykey <> _repno) Then
                    GoTo DoLoad
                Else
                    GoTo PostLoad
                End If
            End If
        End If
DoLoad:
        If cached Then
            _Rep = _ddx1.LoadCached(Of Global.melredor.Employee.Employees)(_repno)
        Else
            _Rep = _ddx1.Load(Of Global.melredor.Employee.Employees)(_repno)
        End If
PostLoad:
    End Sub
    
    Public Sub setRep(ob As Global.melredor.Employee.Employees)
        Dim changed As Boolean
        If isloadedRep Then
            If CObj(Rep) IsNot CObj(ob) Then
                changed = True
            Else 
                changed = False
            End If
        Else 
            changed = True
        End If
        
        _Rep = ob
        If ob Is Nothing Then
            _repno = Nothing
        
        ElseIf _repno.HasValue AndAlso _repno = CObj(ob).__primarykey Then
            changed = False
        Else
            _repno = Convert.ToInt32(CObj(ob).__primarykey)
            changed = True
        End If
         
        If changed Then
        PropertyHasChanged("repno")
        End If
    End Sub
    
    Private _edit_userno As Integer?
    <DataMember> _
    Public Overridable Property edit_userno() As Integer?
        Get
            Return _edit_userno
        End Get
        Set(ByVal value As  Integer?)
            If Not value.HasValue OrElse value = 0 Then value = Nothing
            Dim propswrite As Boolean = False
            value = CType(PropertyModify("edit_userno", value), Integer?)
            If Not value.HasValue Then
                If _edit_userno.HasValue Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_edit_userno) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Db_Loyaltycard_Detail]", value))
            _Edit_User = Nothing
            _edit_userno = value
            PropertyHasChanged("edit_userno")
        End Set
    End Property
    
    Private _Edit_User As Global.melredor.Employee.Employees = Nothing
    <Browsable(True)> _
    <IgnoreDataMember> _
    <JsonIgnore> _
    Public Overridable ReadOnly Property Edit_User() As Global.melredor.Employee.Employees
        Get
            If Not _edit_userno.HasValue Then Return Nothing
            If _Edit_User Is Nothing Then
                If __AutoLoad Then
                    loadEdit_User()
                Else
                    Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                End If
            End If
            Return _Edit_User
        End Get
    End Property
    Public ReadOnly Property edit_userno_NiceID As String
        Get
            If Not edit_userno.HasValue Then Return Nothing
            Dim _x As Integer? = edit_userno
            Return _x.ToString
        End Get
    End Property
    
    Public Function isloadedEdit_User() As Boolean
        If _Edit_User Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadEdit_User()
        _Edit_User = Nothing
    End Sub
    
    Public Sub loadEdit_User(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx1 As MelreDorContext = _ddx
        If _ddx1 Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEdit_User")
            End If
        End If
        If Not _edit_userno.HasValue Then
            _Edit_User = Nothing
            Exit Sub
        End If
        If _Edit_User IsNot Nothing Then
            If Not reload Then
                If (_Edit_User Is Nothing OrElse _Edit_User.__primarykey <> _edit_userno) Then
                    GoTo DoLoad
                Else
                    GoTo PostLoad
                End If
            End If
        End If
DoLoad:
        If cached Then
            _Edit_User = _ddx1.LoadCached(Of Global.melredor.Employee.Employees)(_edit_userno)
        Else
            _Edit_User = _ddx1.Load(Of Global.melredor.Employee.Employees)(_edit_userno)
        End If
PostLoad:
    End Sub
    
    Public Sub setEdit_User(ob As Global.melredor.Employee.Employees)
        Dim changed As Boolean
        If isloadedEdit_User Then
            If CObj(Edit_User) IsNot CObj(ob) Then
                changed = True
            Else 
                changed = False
            End If
        Else 
            changed = True
        End If
        
        _Edit_User = ob
        If ob Is Nothing Then
            _edit_userno = Nothing
        
        ElseIf _edit_userno.HasValue AndAlso _edit_userno = CObj(ob).__primarykey Then
            changed = False
        Else
            _edit_userno = Convert.ToInt32(CObj(ob).__primarykey)
            changed = True
        End If
         
        If changed Then
        PropertyHasChanged("edit_userno")
        End If
    End Sub
    
    Private _edit_date As Date?
    <DataMember> _
    Public Overridable Property edit_date() As Date?
        Get
            Return _edit_date
        End Get
        Set(ByVal value As  Date?)
Dim propswrite As Boolean = False
            value = CType(PropertyModify("edit_date", value), Date?)
            If Not value.HasValue Then
                If _edit_date.HasValue Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_edit_date) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            _edit_date = value
            PropertyHasChanged("edit_date")
        End Set
    End Property
    
    Private _creditnoteno As Integer?
    <DataMember> _
    Public Overridable Property creditnoteno() As Integer?
        Get
            Return _creditnoteno
        End Get
        Set(ByVal value As  Integer?)
            If Not value.HasValue OrElse value = 0 Then value = Nothing
            Dim propswrite As Boolean = False
            value = CType(PropertyModify("creditnoteno", value), Integer?)
            If Not value.HasValue Then
                If _creditnoteno.HasValue Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_creditnoteno) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Creditnote)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_CREDITNOTE #{0} Does Not Exist In Database [Db_Loyaltycard_Detail]", value))
            _Creditnote = Nothing
            _creditnoteno = value
            PropertyHasChanged("creditnoteno")
        End Set
    End Property
    
    Private _Creditnote As Global.melredor.Invoice.Inv_Creditnote = Nothing
    <Browsable(True)> _
    <IgnoreDataMember> _
    <JsonIgnore> _
    Public Overridable ReadOnly Property Creditnote() As Global.melredor.Invoice.Inv_Creditnote
        Get
            If Not _creditnoteno.HasValue Then Return Nothing
            If _Creditnote Is Nothing Then
                If __AutoLoad Then
                    loadCreditnote()
                Else
                    Throw New Exception("Attempted to access Creditnote before calling loadCreditnote [INV_CREDITNOTE]")
                End If
            End If
            Return _Creditnote
        End Get
    End Property
    Public ReadOnly Property creditnoteno_NiceID As String
        Get
            If Not creditnoteno.HasValue Then Return Nothing
            Dim _x As Integer? = creditnoteno
            Return _x.ToString
        End Get
    End Property
    
    Public Function isloadedCreditnote() As Boolean
        If _Creditnote Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadCreditnote()
        _Creditnote = Nothing
    End Sub
    
    Public Sub loadCreditnote(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx1 As MelreDorContext = _ddx
        If _ddx1 Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCreditnote")
            End If
        End If
        If Not _creditnoteno.HasValue Then
            _Creditnote = Nothing
            Exit Sub
        End If
        If _Creditnote IsNot Nothing Then
            If Not reload Then
                If (_Creditnote Is Nothing OrElse _Creditnote.__primarykey <> _creditnoteno) Then
                    GoTo DoLoad
                Else
                    GoTo PostLoad
                End If
            End If
        End If
DoLoad:
        If cached Then
            _Creditnote = _ddx1.LoadCached(Of Global.melredor.Invoice.Inv_Creditnote)(_creditnoteno)
        Else
            _Creditnote = _ddx1.Load(Of Global.melredor.Invoice.Inv_Creditnote)(_creditnoteno)
        End If
PostLoad:
    End Sub
    
    Public Sub setCreditnote(ob As Global.melredor.Invoice.Inv_Creditnote)
        Dim changed As Boolean
        If isloadedCreditnote Then
            If CObj(Creditnote) IsNot CObj(ob) Then
                changed = True
            Else 
                changed = False
            End If
        Else 
            changed = True
        End If
        
        _Creditnote = ob
        If ob Is Nothing Then
            _creditnoteno = Nothing
        
        ElseIf _creditnoteno.HasValue AndAlso _creditnoteno = CObj(ob).__primarykey Then
            changed = False
        Else
            _creditnoteno = Convert.ToInt32(CObj(ob).__primarykey)
            changed = True
        End If
         
        If changed Then
        PropertyHasChanged("creditnoteno")
        End If
    End Sub
    
    Private _nota As String
    <DataMember> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As  String)
Dim propswrite As Boolean = False
            value = CType(PropertyModify("nota", value), String)
            If value Is Nothing Then
                If _nota IsNot Nothing Then
                    propswrite = True
                End If
            ElseIf Not value.Equals(_nota) Then
                propswrite = True
            End If
             
            If Not propswrite Then Exit Property
            _nota = value
            PropertyHasChanged("nota")
        End Set
    End Property
    
#End Region

#Region "SERIALIZATION"
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim FLD As New Dictionary(Of String, Type)(12)
        FLD("loyaltycard_detailno") = GetType(Integer)
        FLD("customerno") = GetType(Integer?)
        FLD("Customer") = GetType(Integer?)
        FLD("datum") = GetType(Date?)
        FLD("invoiceno") = GetType(Integer?)
        FLD("Invoice") = GetType(Integer?)
        FLD("invoice_amount") = GetType(Decimal)
        FLD("points") = GetType(Decimal)
        FLD("auditno") = GetType(Integer?)
        FLD("Audit") = GetType(Integer?)
        FLD("repno") = GetType(Integer?)
        FLD("Rep") = GetType(Integer?)
        FLD("edit_userno") = GetType(Integer?)
        FLD("Edit_User") = GetType(Integer?)
        FLD("edit_date") = GetType(Date?)
        FLD("creditnoteno") = GetType(Integer?)
        FLD("Creditnote") = GetType(Integer?)
        FLD("nota") = GetType(String)
        Return FLD
    End Function
    
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
    
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim val As Object = Nothing
        If dict.TryGetValue("loyaltycard_detailno", val) Then
            If val Is DBNull.Value
                _loyaltycard_detailno = Nothing
            Else
                _loyaltycard_detailno = CType(val, Integer)
            End If
        End If
        If dict.TryGetValue("customerno", val) Then
            If val Is DBNull.Value
                _customerno = Nothing
            Else
                _customerno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("datum", val) Then
            If val Is DBNull.Value
                _datum = Nothing
            Else
                _datum = CType(val, Date?)
            End If
        End If
        If dict.TryGetValue("invoiceno", val) Then
            If val Is DBNull.Value
                _invoiceno = Nothing
            Else
                _invoiceno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("invoice_amount", val) Then
            If val Is DBNull.Value
                _invoice_amount = Nothing
            Else
                _invoice_amount = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("points", val) Then
            If val Is DBNull.Value
                _points = Nothing
            Else
                _points = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value
                _auditno = Nothing
            Else
                _auditno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("repno", val) Then
            If val Is DBNull.Value
                _repno = Nothing
            Else
                _repno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("edit_userno", val) Then
            If val Is DBNull.Value
                _edit_userno = Nothing
            Else
                _edit_userno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("edit_date", val) Then
            If val Is DBNull.Value
                _edit_date = Nothing
            Else
                _edit_date = CType(val, Date?)
            End If
        End If
        If dict.TryGetValue("creditnoteno", val) Then
            If val Is DBNull.Value
                _creditnoteno = Nothing
            Else
                _creditnoteno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("nota", val) Then
            If val Is DBNull.Value
                _nota = Nothing
            Else
                _nota = CType(val, String)
            End If
        End If
    End Sub
    
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(12)
        dict("loyaltycard_detailno") = _loyaltycard_detailno
        dict("customerno") = _customerno
        dict("datum") = _datum
        dict("invoiceno") = _invoiceno
        dict("invoice_amount") = _invoice_amount
        dict("points") = _points
        dict("auditno") = _auditno
        dict("repno") = _repno
        dict("edit_userno") = _edit_userno
        dict("edit_date") = _edit_date
        dict("creditnoteno") = _creditnoteno
        dict("nota") = _nota
        Return dict
    End Function
    
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))   
        Dim i As Integer = 0
        
        If colidx.TryGetValue("loyaltycard_detailno", i) Then
            If reader.IsDBNull(i)
                _loyaltycard_detailno = Nothing
            Else
                _loyaltycard_detailno = reader.GetInt32(i)
            End If
        End If        
        If colidx.TryGetValue("customerno", i) Then
            If reader.IsDBNull(i)
                _customerno = Nothing
            Else
                _customerno = reader.GetInt32(i)
            End If
        End If        
        If colidx.TryGetValue("datum", i) Then
            If reader.IsDBNull(i)
                _datum = Nothing
            Else
                _datum = reader.GetDateTime(i)
            End If
        End If        
        If colidx.TryGetValue("invoiceno", i) Then
            If reader.IsDBNull(i)
                _invoiceno = Nothing
            Else
                _invoiceno = reader.GetInt32(i)
            End If
        End If        
        If colidx.TryGetValue("invoice_amount", i) Then
            If reader.IsDBNull(i)
                _invoice_amount = Nothing
            Else
                _invoice_amount = reader.GetDecimal(i)
                If _invoice_amount > MaxValuePrecisionScale(12, 2) Then
                    _invoice_amount = MaxValuePrecisionScale(12, 2)
                End If
            End If
        End If        
        If colidx.TryGetValue("points", i) Then
            If reader.IsDBNull(i)
                _points = Nothing
            Else
                _points = reader.GetDecimal(i)
                If _points > MaxValuePrecisionScale(12, 2) Then
                    _points = MaxValuePrecisionScale(12, 2)
                End If
            End If
        End If        
        If colidx.TryGetValue("auditno", i) Then
            If reader.IsDBNull(i)
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(i)
            End If
        End If        
        If colidx.TryGetValue("repno", i) Then
            If reader.IsDBNull(i)
                _repno = Nothing
            Else
                _repno = reader.GetInt32(i)
            End If
        End If        
        If colidx.TryGetValue("edit_userno", i) Then
            If reader.IsDBNull(i)
                _edit_userno = Nothing
            Else
                _edit_userno = reader.GetInt32(i)
            End If
        End If        
        If colidx.TryGetValue("edit_date", i) Then
            If reader.IsDBNull(i)
                _edit_date = Nothing
            Else
                _edit_date = reader.GetDateTime(i)
            End If
        End If        
        If colidx.TryGetValue("creditnoteno", i) Then
            If reader.IsDBNull(i)
                _creditnoteno = Nothing
            Else
                _creditnoteno = reader.GetInt32(i)
            End If
        End If        
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i)
                _nota = Nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
