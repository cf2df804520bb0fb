' Builds, pays and deletes supplier reconciliations, and holds the image, discount and
' statement-line entities attached to them. Create reads the supplier's ledger lines and then, in
' one save batch, saves the recon followed by detail rows, copies of unattached statement lines
' and the supplier's pending discounts, all keyed to the new recon number. Pay posts a payment
' journal for amount_payable and then marks the recon paid. Delete refuses paid recons.
' Cr_Rekon_Discount supplies the pending discounts that Create attaches and posts them to a
' journal. Cr_Supplierstatement_Detail lets a positive debit or credit zero the other, except when
' copied.
Imports melredor.Common
Namespace Supplier
Public Class Cr_Recon
    Inherits melredor.DD.Supplier.Cr_Recon
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    ''' <summary>
    ''' Discount rows belonging to this recon, linked to it through the cr_reconno column.
    ''' </summary>
    Public WithEvents Discounts As MelreDorDetailBindingList(Of Cr_Recon, Cr_Rekon_Discount) = New MelreDorDetailBindingList(Of Cr_Recon, Cr_Rekon_Discount)("cr_reconno", Me, Nothing)
    ''' <summary>
    ''' A plain stored value; nothing in this class sums Discounts into it, so callers must set it
    ''' before TotalBeforeDiscounts is read.
    ''' </summary>
    Public Property DiscountsTotal As Decimal

    Public ReadOnly Property TotalBeforeDiscounts As Decimal
        Get
            ' Adds the discounts back onto the payable amount, e.g. amount_payable 900 with
            ' DiscountsTotal 100 gives 1000.
            Return Me.amount_payable + DiscountsTotal
        End Get
    End Property

    Dim _selected As Boolean
    Public Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            _selected = value
            ' Raises a change notification so that bound lists see selection changes.
            PropertyHasChanged("selected")
        End Set
    End Property

    Public Function ImageCount() As Integer
        ' Passes a Nothing tag; how that tag is matched is decided by
        ' DDimageSupport.ImageCountTag.
        Return ImageCountTag(Nothing)
    End Function
    Public Function ImageCountTag(tag As String) As Integer
        Return DDimageSupport.ImageCountTag(Me, tag)
    End Function

    Public WithEvents Images As MelreDorDetailBindingList(Of Cr_Recon, Cr_Recon_Image) = New MelreDorDetailBindingList(Of Cr_Recon, Cr_Recon_Image)("cr_reconno", Me, Nothing)

    Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
        ' Loads Images first, so the helper converts the stored image rows and not an unloaded
        ' list.
        Me.Images.Load(Nothing, False)
        Return DDimageSupport.getDocImagesHelper(Of Cr_Recon_Image)(Me.Images)
    End Function

    Public Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
        ' Hands over this recon's context, the incoming document images, the current Images list
        ' and the recon itself; DDimageSupport applies the changes.
        DDimageSupport.saveDocImagesHelper(Of Cr_Recon_Image, Cr_Recon)(Me._ddx, dimgs, Me.Images, Me)
    End Sub
    Public Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        ' Builds an image row on this recon's context, pointing at the given document image and at
        ' this recon.
        Dim doc As New Cr_Recon_Image
        doc._ddx = Me._ddx
        doc.setDocimg(img)
        doc.setCr_Recon(Me)
        Return doc
    End Function

    Public Shared Sub Delete(ddx As MelreDorContext, cr_reconno As Integer)
        Dim obj As Cr_Recon = ddx.Load(Of Cr_Recon)(cr_reconno)
        ' A paid recon is rejected before any save batch is opened.
        If obj.is_paid Then
            Throw New InvalidBizException("Can't delete paid recon")
        End If
        ddx.BeginSave(False, False, Nothing, Nothing)

        ddx.Delete(obj)

        ddx.EndSave(False)
    End Sub


    ''' <summary>
    ''' A recon counts as existing when it matches the supplier and whichever statement dates the
    ''' supplier has set; with neither date set, any recon for that supplier matches.
    ''' </summary>
    Public Shared Function ExistingRecon(ddx As MelreDorContext, supp As Crmaster) As Boolean
        Dim query As New MelreDorQuery(Of Cr_Recon)(ddx)
        query.AddWhere("supplierno", supp.creditorno)

        If supp.statement_date.HasValue Then
            query.AddWhere("statement_date", supp.statement_date)
        End If
        If supp.statement_date_print.HasValue Then
            query.AddWhere("statement_date_print", supp.statement_date_print)
        End If

        query.Run()

        If query.List.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Shared Function Create(ddx As MelreDorContext, supp As Crmaster) As Cr_Recon
        Dim query_cr As New MelreDorQuery(Of Crdetail)(ddx)
        query_cr.AddWhere("creditorno", supp.creditorno)

        If supp.statement_date.HasValue Then
            ' Without a statement date every line of the supplier qualifies, whatever its purchase
            ' date.
            query_cr.AddWhere("purdate", "<=", supp.statement_date)
        End If
        ' Leaves out lines still marked UnReconciled; this query runs before the save batch opens.
        query_cr.AddWhere("crrekonno", "<>", Crrecondescriptions.UnReconciled)

        query_cr.Run()

        ddx.BeginSave(False, False, Nothing, Nothing)
        Dim trans As New Cr_Recon
        trans.amount_payable = supp.AmountPayable
        ' statement_date comes from the supplier's statement_date_print, not from its
        ' statement_date, and falls back to today when that is empty.
        trans.statement_date = supp.statement_date_print
        If trans.statement_date Is Nothing Then trans.statement_date = Date.Today
        trans.statement_date_print = supp.statement_date_print
        trans.statement_balance = supp.statementbalance
        trans.date_created = Date.Today
        trans.is_paid = False
        trans.payment_date = Nothing
        trans.supplierno = supp.creditorno

        ' The target day is at least 1. Today the 20th with a target of 15 gives the 15th of next
        ' month; today the 10th gives the 15th of this month. DateSerial rolls month 13 into
        ' January of the next year and rolls a day past the month's end into the following month.
        Dim pdayt As Integer = Math.Max(1, supp.payment_day_target)
        If Date.Today.Day > pdayt Then
            trans.target_payment_date = DateSerial(Date.Today.Year, Date.Today.Month + 1, pdayt)
        Else
            trans.target_payment_date = DateSerial(Date.Today.Year, Date.Today.Month, pdayt)
        End If
        ' The recon is saved before the loops because every row created below copies
        ' trans.cr_reconno.
        ddx.Save(trans)

        ' Each detail row records the ledger line's reconciliation state at this point; lines
        ' already Reconciled are also flagged recon_complete and saved.
        For Each crdet As Crdetail In query_cr.List
            Dim rdet As New Cr_Recon_Detail
            rdet.crdetailno = crdet.detailno
            rdet.cr_reconno = trans.cr_reconno
            rdet.crrekonno = crdet.crrekonno
            ddx.Save(rdet)
            If crdet.crrekonno = Crrecondescriptions.Reconciled Then
                crdet.recon_complete = True
                ddx.Save(crdet)
            End If
        Next

        'now the supplierstatements
        Dim qry As New melredor.MelreDorQuery(Of Cr_Supplierstatement_Detail)(ddx)
        qry.AddWhere("supplierno", supp.creditorno)
        qry.AddWhere("cr_reconno", Nothing)
        qry.Run()
        ' Each unattached statement line is copied into a new row tied to this recon; the source
        ' rows are not changed or saved here.
        For Each stmtd As Cr_Supplierstatement_Detail In qry.List
            Dim det As New Cr_Supplierstatement_Detail
            det.supplierno = supp.creditorno
            det.cr_reconno = trans.cr_reconno
            ' CopyTo sets only reference, amounts, note and date, so the supplier and recon
            ' numbers set above stay in place.
            stmtd.CopyTo(det)
            ddx.Save(det)

        Next

        'transfer discounts for this supplier
        Dim pendingDiscounts = Cr_Rekon_Discount.PendingForSupplier(ddx, supp.creditorno)
        ' These are either discount rows already stored without a recon or new rows built from the
        ' supplier's discount setup; either way they are attached to this recon and saved.
        For Each disc In pendingDiscounts
            disc.cr_reconno = trans.cr_reconno
            ddx.Save(disc)
        Next

        ddx.EndSave(False)

        Return trans
    End Function
    Public ReadOnly Property SupplierName As String
        Get
            Me.loadSupplier(False, False)
            ' Loads the supplier on demand before reading its trading name.
            Return Me.Supplier.nametrading
        End Get
    End Property

    Public ReadOnly Property SupplierStatus As String
        Get
            ' No status gives Nothing; any failure while loading gives "ERR" and is not raised.
            Try
                Me.loadSupplier(False, False)
                If (Me.Supplier.statusno1.HasValue) Then
                    Me.Supplier.loadStatus1(False, False)
                    Return Me.Supplier.Status1.description
                End If
                Return Nothing
            Catch ex As Exception
                Return "ERR"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Posts a single-line "P" journal that debits amount_payable to the given GL account for this
    ''' supplier, processes it, then saves the recon as paid with the journal's audit number and the
    ''' payment date, all inside one save batch.
    ''' </summary>
    Public Sub Pay(ddx As MelreDorContext, glaccountno As Integer, paymentdate As Date)
        ddx.BeginSave(True, False, Nothing, Nothing)
        Dim jrnl As New Cr_Journal
        jrnl.Init(ddx)
        jrnl.jtype = "P"

        ddx.Save(jrnl)

        Dim ln As New Cr_Journal_Detail
        ln._ddx = ddx
        ln.setCrjrnl(jrnl)

        ln.glaccno = glaccountno
        ln.transdate = paymentdate
        ' The description is "s" followed by the payment date in short date format.
        ln.description = String.Format("s{0:d}", ln.transdate)
        ln.debit = Me.amount_payable
        ln.supplierno = Me.supplierno
        jrnl.Details.Add(ln)

        jrnl.Details.Save(ddx)
        jrnl.Process(ddx)

        ' Binds the recon to the payment context so it is saved through the same batch as the
        ' journal.
        Me._ddx = ddx
        Me.auditno = jrnl.auditno
        Me.is_paid = True
        Me.payment_date = ln.transdate

        ddx.Save(Me)

        ddx.EndSave(True)
    End Sub

    Private Sub Cr_Recon_AfterLoad() Handles Me.AfterLoad
        ' Records loaded without statement_date_print take it from statement_date when that has a
        ' value.
        If Me.statement_date_print Is Nothing Then
            If Me.statement_date IsNot Nothing Then
                Me.statement_date_print = Me.statement_date
            End If
        End If

    End Sub

    Public ReadOnly Property BankName As String
        Get
            ' Unlike SupplierName, these bank properties do not call loadSupplier first.
            If Me.Supplier.bankno IsNot Nothing Then
                Return Me.Supplier.Bank.description
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property BankBranch As String
        Get
            If Me.Supplier.bankbranchno.HasValue Then
                Return Me.Supplier.Bankbranch.branchname
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property BankBranchCode As String
        Get
            If Me.Supplier.bankbranchno.HasValue Then
                Return Me.Supplier.Bankbranch.branchcode
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property BankAccountType As String
        Get
            If Me.Supplier.banktypeno.HasValue Then
                Return Me.Supplier.Banktype.banktypedesc
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property BankAccountNumber As String
        Get
            Return Me.Supplier.bankaccno
        End Get
    End Property
    Public ReadOnly Property AccountNoAtSupplier As String
        Get
            Return Me.Supplier.craccnoatsup
        End Get
    End Property
    Public ReadOnly Property BankPaymentReference As String
        Get
            Return Me.Supplier.bank_reference
        End Get
    End Property

End Class

''' <summary>
''' Image link row for a recon; it exposes the base class's document image through IDocImageImpl and
''' accepts its parent recon through IDetailObject.
''' </summary>
Public Class Cr_Recon_Image
    Inherits melredor.DD.Supplier.Cr_Recon_Image
    Implements IDocImageImpl
    Implements IDetailObject(Of Cr_Recon)

#Region "Partial Class Inheritance"
    Shadows Property Docimg As melredor.Common.C_Document_Image Implements IDocImageImpl.Docimg
        Get
            ' Loads the linked document image on first read.
            loadDocimg(False, False)
            Return MyBase.Docimg
        End Get
        Set(value As melredor.Common.C_Document_Image)
            setDocimg(value)
        End Set
    End Property

    Shadows Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(value As Integer?)
            MyBase.docimgno = value
        End Set
    End Property
    Public Sub setParent(ob As Cr_Recon) Implements IDetailObject(Of Cr_Recon).setParent
        setCr_Recon(ob)
    End Sub
#End Region
End Class

''' <summary>
''' Discount line for a supplier recon; a line with no cr_reconno is pending, and one with
''' supplierjrnlno set has been posted.
''' </summary>
Public Class Cr_Rekon_Discount
    Inherits melredor.DD.Supplier.Cr_Rekon_Discount
    Implements IDetailObject(Of Cr_Recon)

    Public Sub setParent(ob As Cr_Recon) Implements IDetailObject(Of Cr_Recon).setParent
        setCr_Recon(ob)
    End Sub

    Public ReadOnly Property IsProcessed As Boolean
        Get
            Return Me.supplierjrnlno.HasValue
        End Get
    End Property

    ''' <summary>
    ''' Returns every discount attached to the given recon, whether posted or not.
    ''' </summary>
    Public Shared Function ForCompletedRecon(ddx As MelreDorContext, cr_reconno As Integer) As MelreDorBindingList(Of Cr_Rekon_Discount)
        Dim query As New MelreDorQuery(Of Cr_Rekon_Discount)(ddx)
        query.AddWhere("cr_reconno", cr_reconno)
        query.Run()
        Return query.List
    End Function

    ''' <summary>
    ''' Returns the supplier's stored discounts that have no recon yet. Only when there are none
    ''' does it build new unsaved rows from the supplier's discount setup, copying description,
    ''' percentage and GL account but no amount.
    ''' </summary>
    Public Shared Function PendingForSupplier(ddx As MelreDorContext, supplierno As Integer) As MelreDorBindingList(Of Cr_Rekon_Discount)
        Dim query As New MelreDorQuery(Of Cr_Rekon_Discount)(ddx)
        query.AddWhere("supplierno", supplierno)
        query.AddWhere("cr_reconno", Nothing)
        query.Run()

        If query.List.Count > 0 Then
            Return query.List
        End If

        Dim qlist As New MelreDorBindingList(Of Cr_Rekon_Discount)
        Dim supp As Crmaster = ddx.Load(Of Crmaster)(supplierno)
        supp.Discounts.Load(Nothing, False)
        For Each cd As Cr_Discount In supp.Discounts
            Dim rd As New Cr_Rekon_Discount
            rd._ddx = ddx
            rd.crdiscountno = cd.crdiscountno
            rd.description = cd.description
            rd.discount_percentage = cd.discount_percentage
            rd.glaccountno = cd.glaccountno
            rd.supplierno = supplierno
            qlist.Add(rd)
        Next

        Return qlist

    End Function

    ''' <summary>
    ''' Posts every unposted discount in the list to one journal dated datum. A positive amount
    ''' becomes a debit, and zero or a negative amount becomes a credit of its absolute value: 50
    ''' gives debit 50, -30 gives credit 30. It throws if nothing is left to post, before the
    ''' journal is processed, and afterwards stamps each posted discount with the journal number.
    ''' </summary>
    Public Shared Function ProcessDiscounts(ddx As MelreDorContext, supplierno As Integer, discounts As MelreDorBindingList(Of Cr_Rekon_Discount), datum As Date) As Cr_Journal
        Dim suppl As Crmaster = ddx.Load(Of Crmaster)(supplierno)
        Dim jrnl As New Cr_Journal
        jrnl.Init(ddx)
        ' Produces the trading name, "Discounts", today's date as dd-MM-yyyy and the current
        ' user's employee code.
        jrnl.description = String.Format("{2} Discounts {0:dd-MM-yyyy} Emp {1}", Date.Today, ddx.ActiveUser.empcode, suppl.nametrading)

        Dim lst As New List(Of Cr_Rekon_Discount)

        For Each rd In discounts

            If rd.IsProcessed Then Continue For ''ignore this if previously processed

            lst.Add(rd)

            Dim ln = jrnl.addLine
            ln.Init(ddx)

            ln.transdate = datum
            ln.supplierno = supplierno
            If rd.discount_amount > 0 Then
                ln.debit = rd.discount_amount
                ln.credit = 0
            Else
                ln.debit = 0
                ln.credit = Math.Abs(rd.discount_amount)
            End If
            ln.glaccno = rd.glaccountno
            ln.description = rd.description
            ln.reference = ln.description
            ln.note = rd.nota

        Next
        If lst.Count = 0 Then
            Throw New InvalidBizException("No discounts to process")
        End If
        jrnl.Process(ddx)

        For Each rd In lst
            rd.supplierjrnlno = jrnl.crjrnlno
            ddx.Save(rd)
        Next
        Return jrnl
    End Function
End Class

''' <summary>
''' Statement line from a supplier, either unattached or copied onto a recon by Cr_Recon.Create.
''' </summary>
Public Class Cr_Supplierstatement_Detail
    Inherits melredor.DD.Supplier.Cr_Supplierstatement_Detail

    Public ReadOnly Property DebitMinCredit As Decimal
        Get
            Return Me.debit - Me.credit
        End Get
    End Property

    Public ReadOnly Property CreditMinDebit As Decimal
        Get
            Return Me.credit - Me.debit
        End Get
    End Property

    ''' <summary>
    ''' Setting one side to a positive value zeroes the other: setting credit 40 on a line with
    ''' debit 40 leaves debit 0. Setting zero or a negative value changes nothing.
    ''' </summary>
    Private Sub Cr_Supplierstatement_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "credit" Then
            If Me.credit > 0 Then
                Me.debit = 0
            End If
        End If

        If e.PropertyName = "debit" Then
            If Me.debit > 0 Then
                Me.credit = 0
            End If
        End If
    End Sub

    Public Sub CopyTo(ByRef other As Cr_Supplierstatement_Detail)
        ' Events are suspended so that setting credit after debit does not zero the copied debit
        ' through the handler above; the copy keeps both amounts exactly as in the source.
        other.SuspendPropertyChangeEvent()
        other.reference = Me.reference
        other.debit = Me.debit
        other.credit = Me.credit
        other.allocationnote = Me.allocationnote
        other.datum = Me.datum
        other.ResumePropertyChangeEvent()
    End Sub
End Class
End Namespace
