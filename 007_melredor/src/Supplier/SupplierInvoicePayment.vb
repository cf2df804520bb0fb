' Builds and posts supplier invoice payments. It loads a supplier's credit lines from crdetail as
' SupplierInvoicePaymentDetail rows and keeps UnallocatedDebits current as rows change. It then
' either captures the selected rows into a Cr_Recon awaiting payment or processes them straight
' into a creditor journal. Init or a LoadDetails call must come first, because Calc reads through
' the stored _ddx context and RefreshDetails reads Supplier for payment terms. Each detail keeps a
' Parent link so selecting it can pull the parent's DefaultDiscount. SupplierMerge moves supplier
' references from one number to another inside one save bracket.
Option Strict Off
Imports AppCore
Imports melredor.Common

Namespace Supplier

Public Class SupplierInvoicePayment
    Implements System.ComponentModel.INotifyPropertyChanged
    Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Unpaid makes RefreshDetails keep only lines whose credit exceeds their allocation; All keeps
    ''' any line with a positive credit.
    ''' </summary>
    Public Enum filtermodes
        Unpaid
        All
    End Enum

    Property supplierno As Integer
    Property filtermode As filtermodes = filtermodes.Unpaid
    ''' <summary>
    ''' The MinValue and MaxValue defaults mean no bound, because RefreshDetails adds a purdate
    ''' condition only when a date has moved off its default.
    ''' </summary>
    Property date_from As Date = Date.MinValue
    Property date_to As Date = Date.MaxValue
    ''' <summary>
    ''' Declared WithEvents so Details_ListChanged reruns Calc on every add, remove or item change.
    ''' Assigning a new list rebinds the handler to that list.
    ''' </summary>
    Public WithEvents Details As New MelreDorBindingList(Of SupplierInvoicePaymentDetail)
    Property UnallocatedDebits As Decimal
    Property DefaultDiscount As Decimal
    Property Supplier As Crmaster
    Property PaymentAccountNo As Integer
    Property DiscountAccountNo As Integer
    Property PaymentDate As Date
    Property PaymentBranchNo As Integer

    ''' <summary>
    ''' Returns Nothing until a context is stored or when the branch number is 0; otherwise it loads
    ''' the branch on every access.
    ''' </summary>
    ReadOnly Property PaymentBranch As C_Branches
        Get
            If _ddx Is Nothing Then Return Nothing
            If _PaymentBranchNo = 0 Then Return Nothing
            Return _ddx.Load(Of C_Branches)(_PaymentBranchNo)
        End Get
    End Property

    Private _branch As C_Branches = Nothing
    Dim _ddx As MelreDorContext

    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy shares the same Details list, Supplier and context.
    ''' </summary>
    Function ShallowCopy() As SupplierInvoicePayment
        Return DirectCast(Me.MemberwiseClone(), SupplierInvoicePayment)
    End Function

    Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        PaymentDate = Date.Today
        PaymentBranchNo = ddx.DefaultBranchNo
    End Sub
    ''' <summary>
    ''' Supplier is loaded before RefreshDetails runs because due dates use Supplier.terms. A fresh
    ''' Details list is created, so no earlier selections survive.
    ''' </summary>
    Sub LoadDetails(ddx As MelreDorContext)
        _ddx = ddx
        Supplier = ddx.Load(Of Crmaster)(supplierno)
        DefaultDiscount = Supplier.settlementdiscount
        PaymentAccountNo = ddx.Config.GL_Bank
        ' If this config value is 0, Check rejects both Capture and Process.
        DiscountAccountNo = ddx.Config.getConfigInt("gl.acc.supplierdiscount")
        Details = New MelreDorBindingList(Of SupplierInvoicePaymentDetail)
        RefreshDetails(ddx)
    End Sub

    ''' <summary>
    ''' Merges query results into Details rather than replacing them. Rows whose detailno is already
    ''' present keep their selection and entered amounts, and rows that no longer match the filter
    ''' are not removed.
    ''' </summary>
    Sub RefreshDetails(ddx As MelreDorContext)
        Dim qr As New MelreDorQuery(Of SupplierInvoicePaymentDetail)(ddx)
        qr.AddWhere("creditorno", supplierno)
        qr.AddWhere("credit", ">", 0)
        If filtermode = filtermodes.Unpaid Then qr.AddCustomWhere("credit > allocation")
        If date_from > Date.MinValue Then qr.AddWhere("purdate", ">=", date_from)
        If date_to < Date.MaxValue Then qr.AddWhere("purdate", "<=", date_to)
        qr.Run()

        Dim alreadypresent As New List(Of Integer)
        For Each ed In Me.Details
            alreadypresent.Add(ed.detailno)
        Next

        For Each dr In qr.List
            If Not alreadypresent.Contains(dr.detailno) Then
                dr.Parent = Me
                If dr.purdate.HasValue Then
                    ' Example: a purdate of 10 March with terms of 30 gives a due date of 9 April.
                    ' Lines with no purchase date are treated as due today.
                    dr.DueDate = dr.purdate.Value.AddDays(Supplier.terms)
                Else
                    dr.DueDate = Date.Today
                End If
                Details.Add(dr)
            End If
        Next
        ' Each Details.Add above already fires ListChanged and Calc; this call covers the case
        ' where nothing new was added.
        Calc()

    End Sub
    ''' <summary>
    ''' Reloads only the lines tied to one reconciliation, with no date or paid filter. DueDate,
    ''' DefaultDiscount and the GL account numbers are not set on this path.
    ''' </summary>
    Sub LoadDetailsForCaptured(ddx As MelreDorContext, cr_reconno As Integer)
        _ddx = ddx
        Supplier = ddx.Load(Of Crmaster)(supplierno)
        Details = New MelreDorBindingList(Of SupplierInvoicePaymentDetail)
        Dim qr As New MelreDorQuery(Of SupplierInvoicePaymentDetail)(ddx)
        qr.AddWhere("creditorno", supplierno)
        qr.AddWhere("cr_reconno", cr_reconno)
        qr.Run()
        For Each dr In qr.List
            dr.Parent = Me
            Details.Add(dr)
        Next
        Calc()
    End Sub


    Sub Calc()
        ' Sums each of the supplier's debit lines minus what has already been paid, credited or
        ' discounted against it. If there are no rows, the coalesce turns the result into 0.
        Dim availableforallocation = Utils.coalesceDecimal(_ddx.getSQLvalueDecimal("select sum(debit-( coalesce(payment_amount,0) + coalesce(payment_credits,0) + coalesce(payment_discount,0) )) from crdetail where creditorno=@creditorno", New With {.creditorno = supplierno, .purdate = date_to}), 0)

        ' Each selected unpaid line's payment_credits draws on that pool. Example: a pool of 500
        ' and selected lines using 200 and 350 leaves -50, which IsValid rejects.
        For Each d In Details
            If d.SelectedNotPaid Then
                availableforallocation -= d.payment_credits
            End If
        Next
        UnallocatedDebits = availableforallocation
        ' UnallocatedDebits is an auto-property with no notification of its own, so the change is
        ' announced here.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("UnallocatedDebits"))
    End Sub
    Function IsValid() As Boolean
        If UnallocatedDebits < 0 Then Return False

        Return True
    End Function

    Private Sub Details_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles Details.ListChanged
        Calc()
    End Sub

    ''' <summary>
    ''' Every selected unpaid line must balance exactly, and both GL accounts must be non-zero.
    ''' Capture and Process both call this before BeginSave, so a failure writes nothing.
    ''' </summary>
    Private Sub Check()
        For Each d In Details
            If Not d.SelectedNotPaid Then Continue For
            If Not d.IsBalanced Then
                Throw New InvalidBizException(String.Format("Supplier Invoice {0} ({1} {2}) not in balance", d.suppinvno, d.module_, d.docrefno))
            End If
        Next
        If PaymentAccountNo = 0 Then Throw New InvalidBizException("Payment GL Account not supplied")
        If DiscountAccountNo = 0 Then Throw New InvalidBizException("Supplier Discount GL Account not supplied")

    End Sub

    ''' <summary>
    ''' Returns only the first warning that applies, or an empty string if none does. Example: with
    ''' 300 unallocated, payments of 200 and discounts of 50, 300 &gt;= 250 and payments are
    ''' positive, so the first message is returned.
    ''' </summary>
    Function GetCaptureWarnings() As String
        Dim total_payments As Decimal = 0
        Dim total_discounts As Decimal = 0
        For Each d In Details
            If Not d.SelectedNotPaid Then Continue For
            total_payments += d.payment_amount
            total_discounts += d.payment_discount
        Next
        If UnallocatedDebits >= (total_payments + total_discounts) And total_payments > 0 Then
            Return "Unallocated credits remaining"
        End If
        If UnallocatedDebits < 0 Then
            Return "Too many credits allocated / pay later payments pending"
        End If

        Return String.Empty
    End Function

    Class CaptureResult
        Public CapturedRecon As Cr_Recon
        Public Journal As Cr_Journal
    End Class

    ''' <summary>
    ''' Records the selection as a Cr_Recon awaiting payment instead of posting the payment. Only
    ''' the discount is journalled now. All saves happen between BeginSave and EndSave.
    ''' </summary>
    Function Capture(ddx As MelreDorContext) As CaptureResult
        Check()
        Dim total_payments As Decimal = 0
        Dim total_discounts As Decimal = 0

        Dim invlist As New List(Of String)
        For Each d In Details
            If Not d.SelectedNotPaid Then Continue For
            total_payments += d.payment_amount
            total_discounts += d.payment_discount
            invlist.Add(d.suppinvno)
        Next
        Dim discountacc = Me.DiscountAccountNo

        Dim rv = New CaptureResult
        Dim sp = Me.Supplier
        ddx.BeginSave()
        Dim recon As New Cr_Recon
        recon.amount_payable = total_payments
        recon.statement_date = sp.statement_date_print
        If recon.statement_date Is Nothing Then recon.statement_date = Date.Today
        recon.statement_date_print = sp.statement_date_print
        recon.statement_balance = sp.statementbalance
        recon.date_created = Date.Today
        recon.is_paid = False
        recon.payment_date = Nothing
        recon.supplierno = sp.creditorno

        ' The target day is clamped to at least 1. If today is past it, the target moves to next
        ' month. Example: on the 20th with a target of 15, the result is the 15th of next month.
        ' DateSerial rolls month 13 into January of the next year, and it rolls a day past the
        ' month's end into the following month.
        Dim pday_target = Math.Max(1, sp.payment_day_target)
        If Date.Today.Day > pday_target Then
            recon.target_payment_date = DateSerial(Date.Today.Year, Date.Today.Month + 1, pday_target)
        Else
            recon.target_payment_date = DateSerial(Date.Today.Year, Date.Today.Month, pday_target)
        End If
        ' The recon is saved before the loop below copies recon.cr_reconno onto each recon detail
        ' and each line.
        ddx.Save(recon)

        If total_discounts > 0 Then
            Dim jnl = New Cr_Journal()
            jnl.Init(ddx)
            jnl.branchno = PaymentBranchNo
            jnl.description = "Invoice Payment"
            Dim drline = jnl.addLine()
            drline.supplierno = supplierno
            drline.transdate = PaymentDate
            drline.glaccno = discountacc
            drline.vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno
            drline.debit = total_discounts
            drline.description = "Discount"
            If Supplier.is_vat_registered Then
                drline.vattypeno = C_Vattable.NormalInput(ddx).vatno
            Else
                drline.vattypeno = C_Vattable.NotApplicable(ddx).vatno
            End If
            ' The journal is processed before its crjrnlno is stamped onto every selected line.
            jnl.Process(ddx)
            For Each d In Details
                If Not d.SelectedNotPaid Then Continue For
                d.payment_journalno = jnl.crjrnlno
            Next
            rv.Journal = jnl
        End If

        For Each d In Details
            If Not d.SelectedNotPaid Then Continue For
            Dim rct As New Cr_Recon_Detail
            rct.crdetailno = d.detailno
            rct.cr_reconno = recon.cr_reconno
            rct.crrekonno = Crrecondescriptions.Reconciled
            ddx.Save(rct)
            ' Setting allocation equal to credit makes Paid true, so the line leaves the Unpaid
            ' filter and drops out of SelectedNotPaid.
            d.allocation = d.credit
            d.crrekonno = Crrecondescriptions.Reconciled
            d.clerkno = ddx.ActiveUserNo
            d.recon_complete = True
            d.cr_reconno = recon.cr_reconno
            ddx.Save(d)
        Next
        ddx.EndSave()
        rv.CapturedRecon = recon
        Return rv
    End Function

    ''' <summary>
    ''' Posts the payment directly. It builds one journal with up to two debit lines, one to the
    ''' payment account for payments and one to the discount account for discounts. The journal is
    ''' processed only if it has at least one line, but selected lines are marked allocated either
    ''' way.
    ''' </summary>
    Sub Process(ddx As MelreDorContext)
        Check()
        Dim paymentacc = Me.PaymentAccountNo
        Dim discountacc = Me.DiscountAccountNo
        Dim total_payments As Decimal = 0
        Dim total_discounts As Decimal = 0

        Dim invlist As New List(Of String)
        For Each d In Details
            If Not d.SelectedNotPaid Then Continue For
            total_payments += d.payment_amount
            total_discounts += d.payment_discount
            invlist.Add(d.suppinvno)
        Next

        ddx.BeginSave()
        Dim jnl = New Cr_Journal()
        jnl.Init(ddx)
        jnl.branchno = PaymentBranchNo
        jnl.description = "Invoice Payment"

        If total_payments > 0 Then
            Dim drline = jnl.addLine()
            drline.supplierno = supplierno
            drline.transdate = PaymentDate
            drline.glaccno = paymentacc
            drline.vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno
            drline.debit = total_payments
            ' Example: invoices A1 and A2 give the supplier's trading name followed by "Invoices
            ' A1,A2".
            drline.description = String.Format("{0} Invoices {1}", Me.Supplier.nametrading, Join(invlist.ToArray, ","))
        End If

        If total_discounts > 0 Then
            Dim drline = jnl.addLine()
            drline.supplierno = supplierno
            drline.transdate = PaymentDate
            drline.glaccno = discountacc
            drline.vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno
            drline.debit = total_discounts
            drline.description = String.Format("{0} Discount", Me.Supplier.nametrading)
            If Supplier.is_vat_registered Then
                drline.vattypeno = C_Vattable.NormalInput(ddx).vatno
            Else
                drline.vattypeno = C_Vattable.NotApplicable(ddx).vatno
            End If
        End If
        If jnl.Details.Count > 0 Then jnl.Process(ddx)

        For Each d In Details
            If Not d.SelectedNotPaid Then Continue For
            ' The journal number is copied only when crjrnlno is positive.
            If jnl.crjrnlno > 0 Then d.payment_journalno = jnl.crjrnlno
            d.allocation = d.credit
            d.crrekonno = Crrecondescriptions.Reconciled
            d.clerkno = ddx.ActiveUserNo
            d.recon_complete = True
            ddx.Save(d)
        Next

        ddx.EndSave()
    End Sub


End Class

''' <summary>
''' Adds payment-screen state to a crdetail row: selection, due date, discount percentage and
''' balance checks.
''' </summary>
Public Class SupplierInvoicePaymentDetail
    Inherits Crdetail

    Property Parent As SupplierInvoicePayment
    Property DueDate As Date
    ''' <summary>
    ''' Derived from payment_discount and credit. Example: a credit of 1000 with a discount of 25
    ''' reads as 2.5, and setting 2.5 stores 25.00. A zero credit reads as 0, which avoids dividing
    ''' by zero.
    ''' </summary>
    Property DiscountPerc As Decimal
        Get
            If credit = 0 Then Return 0
            Return Math.Round((payment_discount / credit) * 100, 2)
        End Get
        Set(value As Decimal)
            payment_discount = Math.Round((credit * value) / 100, 2)

        End Set
    End Property

    Private _selected As Boolean = False
    ''' <summary>
    ''' Change notification fires only on an actual change, but the discount or reset logic below
    ''' runs on every set. Selecting reads Parent.DefaultDiscount, so Parent must already be
    ''' assigned, as both load paths do.
    ''' </summary>
    Property Selected As Boolean
        Set(value As Boolean)
            If _selected <> value Then
                _selected = value
                PropertyHasChanged("Selected")
            End If
            ' Paid lines keep their amounts whether selected or not.
            If Me.Paid Then Return 'Exit if paid
            If _selected Then
                DiscountPerc = _Parent.DefaultDiscount
            Else
                'Deselected
                payment_discount = 0
                payment_credits = 0
                payment_amount = 0
            End If
        End Set
        Get
            Return _selected
        End Get
    End Property

    ReadOnly Property SelectedNotPaid As Boolean
        Get
            Return Selected And Not Paid
        End Get
    End Property

    ''' <summary>
    ''' Needs an exact match. Example: a credit of 1000 balances with a payment of 900, credits of
    ''' 75 and a discount of 25.
    ''' </summary>
    ReadOnly Property IsBalanced As Boolean
        Get
            If payment_amount + payment_credits + payment_discount = credit Then
                Return True
            End If
            Return False
        End Get
    End Property

    ReadOnly Property Paid As Boolean
        Get
            ' A line counts as paid once its allocation equals its credit, which Capture and
            ' Process both set.
            Return allocation = credit
        End Get
    End Property

    ReadOnly Property AllocationDiff As Decimal
        Get
            ' Positive when the allocation exceeds the amounts entered, and negative when it falls
            ' short.
            Return allocation - (payment_amount + payment_credits + payment_discount)
        End Get
    End Property

End Class

''' <summary>
''' Moves every reference to one supplier number onto the main supplier number by running direct
''' table updates.
''' </summary>
Public Class SupplierMerge
    Private _main_supplierno As Integer

    Sub New(main_supplierno As Integer)
        _main_supplierno = main_supplierno
    End Sub

    Sub MergeFrom(ddx As MelreDorContext, mergefromsupplierno As Long)
        ddx.BeginSave()
        ' The same parameter object serves every update, so each statement rewrites @from to @to.
        Dim params = New With {.[from] = mergefromsupplierno, .[to] = _main_supplierno}
        ' Table and column names are formatted into the SQL, while the supplier numbers stay as
        ' parameters. Only the fixed literals below are passed in.
        Dim updateref = Sub(tblname As String, colname As String)
                            Dim sql = String.Format("UPDATE {0} SET {1}=@to WHERE {1}=@from", tblname, colname)
                            ddx.runSQL(sql, params)
                        End Sub

        ' Courier columns are moved as well as supplier columns. The merged-from supplier's own
        ' master row is not changed here; only references to it are moved.
        updateref("C_IMPORT", "CRMASTER_NO")
        updateref("DBMASTER", "DEALERNO")
        updateref("GL_BANK_DETAIL", "SUPPLIERNO")
        updateref("GL_BANK_MATCHRULE", "SUPPLIERNO")
        updateref("ST_GOODS_RECEIVING", "COURIERNO")
        updateref("ST_GOODS_RECEIVING", "SUPPLIERNO")
        updateref("ST_GOODS_RECEIVING_COST", "SUPPLIERNO")
        updateref("ST_ORDER", "SUPPLIERNO")
        updateref("ST_RETURN_TO_SUPPLIER", "COURIERNO")
        updateref("ST_RETURN_TO_SUPPLIER", "SUPPLIERNO")
        updateref("STDETAIL", "SUPPLIERNO")
        updateref("STMASTER", "SUPPLIERNO")
        updateref("STOCK_LOT", "SUPPLIERNO")
        updateref("CR_JOURNAL_DETAIL", "SUPPLIERNO")
        updateref("CR_RECON", "SUPPLIERNO")
        updateref("CR_SUPPLIERSTATEMENT_DETAIL", "SUPPLIERNO")
        updateref("CRDETAIL", "CREDITORNO")

        ddx.EndSave()
    End Sub

End Class

End Namespace
