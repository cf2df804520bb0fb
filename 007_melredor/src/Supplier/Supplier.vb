' Supplier-side entity classes built on the DD.Supplier base classes, plus an advice-note builder.
' Contacts and addresses attach to their supplier through setParent, and addresses can render
' themselves as trimmed multi-line text from their own fields and linked lookups. Reconciliation
' description codes are fixed integers 1 to 13, each with a sign for its effect on the statement
' balance, and loaded description rows sit in a shared cache that lasts for the process. Crstatus
' finds a status by name without regard to case and creates one when none exists.
' SupplierAdviceNote queries a supplier's detail lines and sorts them into lists for either a
' saved or a pending reconciliation.
Imports melredor.DD.Supplier

Namespace Supplier
Public Class Crmaster_Contact
    Inherits DD.Supplier.Crmaster_Contact
    Implements IDetailObject(Of Crmaster)
    ''' <summary>
    ''' Linking a contact to its supplier goes through the base class's setSupplier.
    ''' </summary>
    Public Sub setParent(ob As Crmaster) Implements IDetailObject(Of Crmaster).setParent
        Me.setSupplier(ob)
    End Sub
End Class

Public Class Crmasteraddress
    Inherits DD.Supplier.Crmasteraddress
    Implements IDetailObject(Of Crmaster)

    Public Sub Init(ByVal ddx As MelreDorContext)
        ' Stores the context in the inherited _ddx field, for use by the base class.
        _ddx = ddx
    End Sub

    Public Sub setParent(ob As Crmaster) Implements IDetailObject(Of Crmaster).setParent
        setCreditor(ob)
    End Sub

    Public Function isEmpty() As Boolean
        ' Only add1, zipcode and cityno decide emptiness. An address holding only add2, add3 or a
        ' suburb still counts as empty.
        If Not String.IsNullOrEmpty(Me.add1) _
        OrElse Not String.IsNullOrEmpty(Me.zipcode) _
        OrElse Me.cityno.HasValue Then Return False

        Return True
    End Function

    Public Overridable Function asString() As String
        Dim sb As New Text.StringBuilder

        ' Each line comes from _buildList already trimmed and non-blank. AppendLine puts a line
        ' break after every line, including the last.
        Dim list = Me._buildList
        For Each l In list
            sb.AppendLine(l)
        Next

        Return sb.ToString
    End Function

    Private Function _buildList() As List(Of String)
        ' Lines are gathered in the order add1, add2, add3, suburb, town, province, country and
        ' zipcode. Each linked row is loaded only when its key is set.
        Dim list As New List(Of String)
        list.Add(Me.add1)
        list.Add(Me.add2)
        list.Add(Me.add3)
        If Me.subburbno IsNot Nothing Then
            Me.loadSubburb()
            list.Add(Subburb.suburb)
        End If
        If Me.cityno IsNot Nothing Then
            Me.loadCity()
            list.Add(Me.City.town)
            ' Province is reached only through a city, and country only through a province, so a
            ' missing city also drops province and country.
            If Me.City.provinceno IsNot Nothing Then
                Me.City.loadProvince()
                list.Add(Me.City.Province.province)
                If Me.City.Province.countryno IsNot Nothing Then
                    Me.City.Province.loadCountry()
                    list.Add(Me.City.Province.Country.countryname)
                End If
            End If
        End If
        list.Add(Me.zipcode)

        'remove empties
        Dim emptiesToRemove As New ArrayList

        ' Marks null and whitespace-only lines for removal. The second pass below then keeps only
        ' the trimmed lines that are not empty. For example, add2 = Nothing and add3 = "  " both
        ' vanish, while " Unit 4 " becomes "Unit 4".
        For Each line In list
            If line IsNot Nothing Then line = line.Trim
            If String.IsNullOrEmpty(line) Then emptiesToRemove.Add(line)
        Next

        For Each empty As String In emptiesToRemove
            list.Remove(empty)
        Next

        Dim actlines As New List(Of String)
        For Each line In list
            line = line.Trim
            If line.Length > 0 Then actlines.Add(line)
        Next
        Return actlines
    End Function

    Public ReadOnly Property AddressAsString As String
        Get
            Return Me.asString
        End Get
    End Property

End Class

Public Class Crrecondescriptions
    Inherits melredor.DD.Supplier.Crrecondescriptions
    Implements ITransportable

    ''' <summary>
    ''' These fixed codes 1 to 13 are the keys of the description rows. All, the loaders and
    ''' SupplierStatementBalanceEffect compare against these values.
    ''' </summary>
    Public Shared ReadOnly Property UnReconciled As Integer
        Get
            Return 1
        End Get
    End Property
    Public Shared ReadOnly Property Less_payments_not_credited_on_statement As Integer
        Get
            Return 2
        End Get
    End Property
    Public Shared ReadOnly Property Less_outstanding_invoices As Integer
        Get
            Return 3
        End Get
    End Property
    Public Shared ReadOnly Property Less_goods_returned As Integer
        Get
            Return 4
        End Get
    End Property
    Public Shared ReadOnly Property Less_goods_not_received As Integer
        Get
            Return 5
        End Get
    End Property
    Public Shared ReadOnly Property Minus_invoices_not_due_now As Integer
        Get
            Return 6
        End Get
    End Property
    Public Shared ReadOnly Property Minus_credit_given_by_supplier_not_on_our_statement As Integer
        Get
            Return 7
        End Get
    End Property
    Public Shared ReadOnly Property DoNotPayRts As Integer
        Get
            Return 8
        End Get
    End Property
    Public Shared ReadOnly Property Reconciled As Integer
        Get
            Return 9
        End Get
    End Property
    Public Shared ReadOnly Property PayRTS As Integer
        Get
            Return 10
        End Get
    End Property
    Public Shared ReadOnly Property Less_discount_not_on_statement As Integer
        Get
            Return 11
        End Get
    End Property
    Public Shared ReadOnly Property Less_Interest As Integer
        Get
            Return 12
        End Get
    End Property
    Public Shared ReadOnly Property Plus_credit_note_not_due_now As Integer
        Get
            Return 13
        End Get
    End Property


    ''' <summary>
    ''' Maps a description code to the sign it applies to the statement balance.
    ''' Plus_credit_note_not_due_now (13) gives +1. UnReconciled, Reconciled and PayRTS (1, 9, 10)
    ''' give 0. The remaining listed codes give -1. Any unlisted number, such as 14, falls to Case
    ''' Else and gives 0.
    ''' </summary>
    Public Shared Function SupplierStatementBalanceEffect(ByVal rno As Integer) As Integer
        Select Case rno
            Case UnReconciled
                Return 0

            Case Reconciled
                Return 0
            Case PayRTS
                Return 0

            Case Plus_credit_note_not_due_now
                Return 1
            Case Minus_invoices_not_due_now
                Return -1
            Case Less_payments_not_credited_on_statement
                Return -1
            Case Less_goods_returned
                Return -1
            Case Less_outstanding_invoices
                Return -1
            Case Less_goods_not_received
                Return -1
            Case Minus_credit_given_by_supplier_not_on_our_statement
                Return -1
            Case DoNotPayRts
                Return -1
            Case Less_discount_not_on_statement
                Return -1
            Case Less_Interest
                Return -1
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' This cache is shared across the process and keyed by description code. An entry is loaded
    ''' once and then reused for the rest of the process without reloading.
    ''' </summary>
    Private Shared _loader_cache As New Dictionary(Of Integer, Crrecondescriptions)

    Private Shared Function _loader(rno As Integer) As Crrecondescriptions
        Dim ddx = melredor.Main.newMelreDorContext
        Dim res As Crrecondescriptions
        If _loader_cache.ContainsKey(rno) Then
            res = _loader_cache(rno)
            Return res
        End If
        ' On a cache miss, the row is loaded through the fresh context created above and stored,
        ' so later calls with the same code return the same instance.
        res = ddx.Load(Of Crrecondescriptions)(rno)
        _loader_cache(rno) = res
        Return res
    End Function

#Region "ITransportable"

    Public Function TransportID() As String Implements ITransportable.TransportID
        ' The numeric key serves as the transport ID and is converted to text on return.
        Return Me.crrekonno
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return Me.crrekonno
    End Function
#End Region

#Region "loaders"

    Public Shared ReadOnly Property oUnReconciled As Crrecondescriptions
        Get
            Return _loader(UnReconciled)
        End Get
    End Property

    Public Shared ReadOnly Property oLess_payments_not_credited_on_statement As Crrecondescriptions
        Get
            Return _loader(Less_payments_not_credited_on_statement)
        End Get
    End Property
    Public Shared ReadOnly Property oLess_outstanding_invoices As Crrecondescriptions
        Get
            Return _loader(Less_outstanding_invoices)
        End Get
    End Property
    Public Shared ReadOnly Property oLess_goods_returned As Crrecondescriptions
        Get
            Return _loader(Less_goods_returned)
        End Get
    End Property
    Public Shared ReadOnly Property oLess_goods_not_received As Crrecondescriptions
        Get
            Return _loader(Less_goods_not_received)
        End Get
    End Property
    Public Shared ReadOnly Property oMinus_invoices_not_due_now As Crrecondescriptions
        Get
            Return _loader(Minus_invoices_not_due_now)
        End Get
    End Property
    Public Shared ReadOnly Property oMinus_credit_given_by_supplier_not_on_our_statement As Crrecondescriptions
        Get
            Return _loader(Minus_credit_given_by_supplier_not_on_our_statement)
        End Get
    End Property

    Public Shared ReadOnly Property oDoNotPayRts As Crrecondescriptions
        Get
            Return _loader(DoNotPayRts)
        End Get
    End Property
    Public Shared ReadOnly Property oReconciled As Crrecondescriptions
        Get
            Return _loader(Reconciled)
        End Get
    End Property
    Public Shared ReadOnly Property oPayRts As Crrecondescriptions
        Get
            Return _loader(PayRTS)
        End Get
    End Property
    Public Shared ReadOnly Property oLess_discount_not_on_statement As Crrecondescriptions
        Get
            Return _loader(Less_discount_not_on_statement)
        End Get
    End Property
    Public Shared ReadOnly Property oPlus_credit_note_not_due_now As Crrecondescriptions
        Get
            Return _loader(Plus_credit_note_not_due_now)
        End Get
    End Property

#End Region


    Public Shared ReadOnly Property All As MelreDorBindingList(Of Crrecondescriptions)
        Get
            Dim res As New MelreDorBindingList(Of Crrecondescriptions)
            ' Loads codes 1 to 13 in order through the cache, so the list's positions follow the
            ' code values.
            For i = 1 To 13
                res.Add(_loader(i))
            Next
            Return res
        End Get
    End Property

End Class

Public Class Crrecongroupdescriptions
    Inherits DD.Supplier.Crrecongroupdescriptions


End Class

Public Class Crstatus
    Inherits melredor.DD.Supplier.Crstatus
    Implements ITransportable
    Shared Function forName(ByVal ddx As MelreDorContext, ByVal name As String) As Crstatus
        ' Matches description without regard to case. When several rows match, the first returned
        ' row wins.
        Dim oq As New MelreDorQuery(Of Crstatus)(ddx)

        oq.addWhereStringInsensitive("description", name)
        oq.Run()
        ' When no status has this name, a new one is saved in its own BeginSave/EndSave pair and
        ' returned, so every call yields a stored status.
        If oq.List.Count = 0 Then
            Dim cs As New Crstatus
            cs.description = name
            ddx.BeginSave()
            ddx.Save(cs)
            ddx.EndSave()
            Return cs
        Else
            Return oq.List(0)
        End If

    End Function


#Region "ITransportable"
    Public Function TransportID() As String Implements ITransportable.TransportID
        ' Transport uses the description text rather than the numeric key. The receiving side
        ' resolves it by matching that single description column.
        Return Me.description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Crstatus)(ddx, id, "description")
    End Function
#End Region
End Class

Public Class Crstatus2
    Inherits melredor.DD.Supplier.Crstatus2


End Class

Public Class SupplierAdviceNote
    Public Property Reconciliation As Cr_Recon
    Public Property Supplier As Crmaster
    Public Property Detail As MelreDorBindingList(Of melredor.Queries.ReconDetail)
    Public Property DetailNotDue As MelreDorBindingList(Of melredor.Queries.ReconDetail)
    Public Property Invoices As MelreDorBindingList(Of melredor.Queries.ReconDetail)
    Public Property Reconciled As MelreDorBindingList(Of melredor.Queries.ReconDetail)
    Public Property SupplierStatement As MelreDorBindingList(Of Cr_Supplierstatement_Detail)
    Public Property Discounts As MelreDorBindingList(Of Cr_Rekon_Discount)
    Public Property OurBalance As Decimal ' balance at date of last statement
    Public Property UnAccounted As Decimal


    ''' <summary>
    ''' With cr_reconno, the saved reconciliation is loaded and its captured codes drive the lists.
    ''' Without it, an unsaved Cr_Recon is filled from the supplier's current payable amount,
    ''' statement dates and statement balance.
    ''' </summary>
    Public Sub New(ddx As MelreDorContext, supplierno As Integer, Optional cr_reconno As Integer? = Nothing)
        Dim supplier As Crmaster
        supplier = ddx.Load(Of Crmaster)(supplierno)
        Me.Supplier = supplier
        Dim prevReconNo As Integer = 0

        Dim recon As Cr_Recon

        If cr_reconno IsNot Nothing Then
            recon = ddx.Load(Of Cr_Recon)(cr_reconno)
        Else
            recon = New Cr_Recon
            recon.amount_payable = supplier.AmountPayable
            recon.statement_date = supplier.statement_date
            recon.statement_date_print = supplier.statement_date_print
            recon.statement_balance = supplier.statementbalance
        End If
        Me.Reconciliation = recon

        ' Our side's balance is taken at the reconciliation's statement date, so it can be
        ' compared with the supplier's statement balance.
        Me.OurBalance = Crmaster.BalanceAtDate(ddx, supplierno, recon.statement_date)


        Dim sqlSupps As New MelreDorQuery(Of Cr_Supplierstatement_Detail)(ddx)
        sqlSupps.AddWhere("supplierno", supplierno)
        sqlSupps.AddWhere("cr_reconno", cr_reconno)
        sqlSupps.Run()

        Me.SupplierStatement = sqlSupps.List

        If cr_reconno IsNot Nothing Then

            ' For a saved reconciliation, the in-memory supplier takes on that reconciliation's
            ' statement date and balance. Nothing is saved here.
            supplier.statement_date = recon.statement_date
            supplier.statement_date_print = recon.statement_date_print
            supplier.statementbalance = recon.statement_balance

            ' Finds the newest reconciliation before the chosen one, or 0 when there is none. For
            ' example, with recons 3, 7 and 9 and cr_reconno 9, the result is 7.
            prevReconNo = coalesce(Of Integer)(ddx.getSQLvalueInt("SELECT max(CR_RECONNO) from CR_RECON where supplierno=@supplierno and CR_RECONNO < @cr_reconno", New With {.supplierno = supplierno, .cr_reconno = cr_reconno}), 0)
        Else
            ' Without a chosen reconciliation, the latest existing one counts as the previous one.
            ' With recons 3, 7 and 9, the result is 9.
            prevReconNo = coalesce(Of Integer)(ddx.getSQLvalueInt("SELECT max(CR_RECONNO) from CR_RECON where supplierno=@supplierno", New With {.supplierno = supplierno}), 0)

        End If

        Dim sql As New MelreDorQuery(Of melredor.Queries.ReconDetail)(ddx)
        sql.AddWhere("creditorno", supplierno)
        If cr_reconno Is Nothing Then
            If supplier.statement_date IsNot Nothing Then
                sql.AddWhere("purdate", "<=", supplier.statement_date)
            End If
        End If

        ' ie if it is not on the current selected recon, then by design we want it to show on all recons up to when it gets reconciled
        If cr_reconno Is Nothing Then
            ' Keeps lines never captured in any reconciliation, and lines whose capture belongs to
            ' the newest reconciliation containing that detail line.
            sql.AddCustomWhere(
                <sql>
(
(recon_captured_no = (select max(CR_RECONNO) from CR_RECON_DETAIL where CR_RECON_DETAIL.CRDETAILNO = DETAILNO))
OR
recon_captured_no is null
) 
                               </sql>.Value)
        Else
            ' A saved reconciliation shows only the lines captured in it.
            sql.AddWhere("recon_captured_no", cr_reconno)

        End If

        sql.Run()

        If cr_reconno IsNot Nothing Then
            ' The description shown becomes the one captured at that reconciliation, not the
            ' line's current one.
            For Each l In sql.List
                l.recondesc = l.recon_captured_descr
            Next
        End If


        Dim notdue As New MelreDorBindingList(Of melredor.Queries.ReconDetail)
        Dim due As New MelreDorBindingList(Of melredor.Queries.ReconDetail)

        Dim unrecondescriptions As New List(Of Integer)
        unrecondescriptions.Add(Crrecondescriptions.UnReconciled)

        Dim reconciledvalues As New List(Of Integer)
        reconciledvalues.Add(Crrecondescriptions.Reconciled)
        reconciledvalues.Add(Crrecondescriptions.PayRTS)


        ' Lines coded Reconciled (9) or PayRTS (10) are left out of both lists. UnReconciled (1)
        ' goes to DetailNotDue, and any other code goes to Detail. For a saved reconciliation, the
        ' captured code decides instead; for example, a line captured as 3 lands in Detail.
        For Each l In sql.List
            If cr_reconno Is Nothing Then
                If reconciledvalues.Contains(l.crrekonno) Then
                Else

                    If unrecondescriptions.Contains(l.crrekonno) Then
                        notdue.Add(l)
                    Else
                        due.Add(l)
                    End If
                End If
            Else
                If reconciledvalues.Contains(l.recon_captured_crrekonno) Then
                Else

                    If unrecondescriptions.Contains(l.recon_captured_crrekonno) Then
                        notdue.Add(l)
                    Else
                        due.Add(l)
                    End If
                End If
            End If
            ' Amount is always positive: debit 0 and credit 150 give 150, as do debit 150 and
            ' credit 0.
            l.Amount = Math.Abs(l.debit - l.credit)

        Next
        Me.Detail = due
        Me.DetailNotDue = notdue

        ' all outstanding invoices
        If ddx.Config.getConfigBool("supplier.advicenote.showinvoices", True) Then
            sql = New MelreDorQuery(Of melredor.Queries.ReconDetail)(ddx)
            sql.AddWhere("creditorno", supplierno)
            If recon.statement_date IsNot Nothing Then
                sql.AddWhere("purdate", "<=", recon.statement_date)
            End If
            ' Only lines whose credit exceeds their debit count as outstanding invoices.
            sql.AddWhere("credit_min_debit", ">", 0)

            If cr_reconno Is Nothing Then
                sql.AddWhere("CRREKONNO", "=", Crrecondescriptions.Reconciled)
                sql.AddWhere("recon_captured_no", Nothing)
            Else
                sql.AddWhere("recon_captured_crrekonno", "=", Crrecondescriptions.Reconciled)
                sql.AddWhere("recon_captured_no", cr_reconno)
            End If
            ' Both numbers are spliced into the SQL text. With prevReconNo 7, the filter drops
            ' detail lines already coded Reconciled (9) in recon 7.
            sql.AddCustomWhere("DETAILNO not in (select CRDETAILNO from CR_RECON_DETAIL WHERE CR_RECONNO=@prevReconNo AND CR_RECON_DETAIL.CRREKONNO=@Reconciled)".Replace("@prevReconNo", prevReconNo).Replace("@Reconciled", Crrecondescriptions.Reconciled))
            sql.AddOrderBy("purdate")
            sql.Run()
            Me.Invoices = sql.List
        End If

        ' Built whatever the config says, with the same filters as Invoices except for the
        ' credit-over-debit condition.
        sql = New MelreDorQuery(Of melredor.Queries.ReconDetail)(ddx)

        sql.AddWhere("creditorno", supplierno)
        If recon.statement_date IsNot Nothing Then
            sql.AddWhere("purdate", "<=", recon.statement_date)
        End If
        If cr_reconno Is Nothing Then
            sql.AddWhere("CRREKONNO", "=", Crrecondescriptions.Reconciled)
            sql.AddWhere("recon_captured_no", Nothing)
        Else
            sql.AddWhere("recon_captured_crrekonno", "=", Crrecondescriptions.Reconciled)
            sql.AddWhere("recon_captured_no", cr_reconno)
        End If
        sql.AddCustomWhere("DETAILNO not in (select CRDETAILNO from CR_RECON_DETAIL WHERE CR_RECONNO=@prevReconNo AND CR_RECON_DETAIL.CRREKONNO=@Reconciled)".Replace("@prevReconNo", prevReconNo).Replace("@Reconciled", Crrecondescriptions.Reconciled))
        sql.AddOrderBy("purdate")
        sql.Run()
        Me.Reconciled = sql.List
        If cr_reconno IsNot Nothing Then
            ' A saved reconciliation shows the discounts recorded on it; a pending one shows the
            ' supplier's discounts not yet completed.
            Me.Discounts = Cr_Rekon_Discount.ForCompletedRecon(ddx, cr_reconno.Value)
        Else
            Me.Discounts = Cr_Rekon_Discount.PendingForSupplier(ddx, _Supplier.creditorno)
        End If

    End Sub


End Class
End Namespace
