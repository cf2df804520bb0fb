Namespace Jobcard_
''' <summary>
''' Job card record; the generated part is DD.Jobcard_.Jobcard. Lines link through jobno, images
''' through jobcardno. Totals come from InvoiceServices, as for quotes and sales orders.
''' </summary>
Public Class Jobcard
    Inherits melredor.DD.Jobcard_.Jobcard
    Implements IStockRelatedMain(Of Jobdetails)
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    Public WithEvents Details As MelreDorDetailBindingList(Of Jobcard, Jobdetails)
    Public WithEvents Images As MelreDorDetailBindingList(Of Jobcard, Jobcard_Image)

    ''' <summary>
    ''' Checks and allowances passed on to the invoice made from this job card.
    ''' </summary>
    Public __Check_CreditLimit As Boolean = True
    Public __Check_Rules As Boolean = True
    Public __AllowBelowCost As Boolean = False
    Public __AllowAboveMaxGroupDiscount As Boolean = False
    Public __AllowNegativeStock As Boolean = False

    ''' <summary>
    ''' Till the invoice is made on; not stored on the job card.
    ''' </summary>
    Public Property TillNo As Integer?

    Public Sub New()
        MyBase.New()
        Details = New MelreDorDetailBindingList(Of Jobcard, Jobdetails)("jobno", Me, "orderer")
        Images = New MelreDorDetailBindingList(Of Jobcard, Jobcard_Image)("jobcardno", Me)
    End Sub

    Public Overloads Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Details.NewMaster()
        Images.NewMaster()
        setTaxsystem(ddx.DefaultTaxSystem)
        setBranch(ddx.DefaultBranch)
        employeeno = ddx.ActiveUserNo
        datein = DateTime.Now
        sending_warehouseno = ddx.DefaultWarehouseno
        ' Any value other than "C" gives an account job card, as for quotes.
        If ddx.Config.getConfigStr("invoice.type.default") = "C" Then
            jobcardtype = "C"
        Else
            jobcardtype = "A"
        End If
        allow_belowminstgroupmarkup = ddx.Config.AllowBelowStockGroupMinMarkup
        __AllowBelowCost = ddx.Config.getConfigBool("invoice.line.allow_below_cost")
    End Sub

    Public Function addLine(stockno As Integer, unitno As Integer?, Optional rule_action As Invoice.Inv_Rule_Action = Nothing) As Jobdetails
        Dim ln As New Jobdetails
        If rule_action IsNot Nothing Then ln.inv_rule_actionno = rule_action.ruleactionno
        ln.setJob(Me)
        ln.Init(_ddx, stockno)
        If unitno.HasValue Then ln.stock_unitno = unitno
        Details.Add(ln)
        ln.orderer = Details.IndexOf(ln)
        Calc()
        If rule_action Is Nothing Then CheckRules()
        Return ln
    End Function

    Public Function addLine(ddx As MelreDorContext, stockno As Integer, unitno As Integer?) As Jobdetails Implements IStockRelatedMain(Of Jobdetails).addLine
        _ddx = ddx
        Return addLine(stockno, unitno)
    End Function

    Public Sub CheckRules()
        If __Check_Rules AndAlso Not completed Then
            Dim isvc As New InvoiceServices(Me)
            isvc.CheckRules()
        End If
    End Sub

    ''' <summary>
    ''' Totals, discount and amounts due from the lines; left as stored until the lines are loaded.
    ''' </summary>
    Public Sub Calc()
        If Not Details.IsLoaded Then Return
        Dim isvc As New InvoiceServices(Me)
        total_exc = isvc.totalex
        total_inc = isvc.totalinc
        total_tax = isvc.taxtotal
        discount_amount = isvc.discount_amount
        due = isvc.due
        rounding = isvc.rounding
        change = isvc.change
        amount_onaccount = isvc.amount_onaccount
    End Sub

    Private _inDetailChanged As Boolean = False

    ''' <summary>
    ''' A line changed: the job card is marked changed and its totals are redone; a quantity
    ''' change also reruns the rules.
    ''' </summary>
    Protected Friend Sub DetailChanged(detailprop As String)
        If _inDetailChanged Then Return
        _inDetailChanged = True
        Try
            PropertyHasChanged("details")
            SuspendPropertyChangeEvent()
            If detailprop = "quantity" Then CheckRules()
            Calc()
            ResumePropertyChangeEvent()
        Finally
            _inDetailChanged = False
        End Try
    End Sub

    Private Sub Details_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles Details.ListChanged
        If _ddx Is Nothing Then Exit Sub
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Then Calc()
    End Sub

    ''' <summary>
    ''' Groups recipe BoM lines by item and shares the quantity short of stock among them, last
    ''' line first, as the invoice does.
    ''' </summary>
    Public Sub AssignQuantityToManufacture()
        Dim dproducts As New Dictionary(Of Integer, List(Of Jobdetails))
        For Each drow As Jobdetails In Details
            If drow.stockno Is Nothing Then Continue For
            If Not drow.Stock.recipeitem Then Continue For
            If Not drow.Stock.bom Then Continue For
            If Not dproducts.ContainsKey(CInt(drow.stockno)) Then dproducts(CInt(drow.stockno)) = New List(Of Jobdetails)
            dproducts(CInt(drow.stockno)).Insert(0, drow)
        Next
        For Each stockno As Integer In dproducts.Keys
            Dim qty As Decimal = 0
            For Each drow In dproducts(stockno)
                qty += drow.quantity
            Next
            Dim firstdetail = dproducts(stockno)(0)
            Dim qty_remain As Decimal = If(firstdetail.InStock > 0, qty - firstdetail.InStock, qty)
            For Each drow In dproducts(stockno)
                drow.AssignedQuantityToManufacture = Math.Min(drow.quantity, qty_remain)
                qty_remain -= drow.AssignedQuantityToManufacture
                If qty_remain < 0 Then qty_remain = 0
            Next
        Next
    End Sub

    Public Overloads Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) Implements IHasDocImage.getDocImages
        Images.Load()
        Return DDimageSupport.getDocImagesHelper(Of Jobcard_Image)(Images)
    End Function

    Public Overloads Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Jobcard_Image, Jobcard)(_ddx, dimgs, Images, Me)
    End Sub

    Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim nimg = New Jobcard_Image
        nimg._ddx = _ddx
        nimg.setDocimg(img)
        nimg.setJobcard(Me)
        Return nimg
    End Function

End Class
End Namespace
