' Represents a supplier master record on top of the base entity: it creates and finds suppliers by
' code, works out balances from the crdetail ledger, and derives statement reconciliation figures
' from them. It also spreads the supplier's debits over its credit rows as allocations, validates
' the record, parses email lists, looks up addresses and converts itself to and from a transport
' dictionary. Init stores the context in _ddx, and the queries and lazy properties go through it,
' so a new record needs Init before they are used. Several figures are cached in nullable fields
' on first read, and Calc clears all of them together.
Imports System.Net.Mail


Namespace Supplier
Public Class Crmaster
    Inherits DD.Supplier.Crmaster
    Implements ITransportable, ITransportableDictionary

    ''' <summary>
    ''' The address list links its rows by "creditorno", while the discount and contact lists below
    ''' link by "supplierno".
    ''' </summary>
    Public WithEvents AddressList As MelreDorDetailBindingList(Of Crmaster, Crmasteraddress) = New MelreDorDetailBindingList(Of Crmaster, Crmasteraddress)("creditorno", Me, Nothing)

    Public WithEvents Discounts As MelreDorDetailBindingList(Of Crmaster, Cr_Discount) = New MelreDorDetailBindingList(Of Crmaster, Cr_Discount)("supplierno", Me, Nothing)
    Public WithEvents Contacts As MelreDorDetailBindingList(Of Crmaster, Crmaster_Contact) = New MelreDorDetailBindingList(Of Crmaster, Crmaster_Contact)("supplierno", Me, Nothing)
    ''' <summary>
    ''' Only sets the active flag and edit time; no context is attached here, so Init must follow
    ''' before anything reads through _ddx.
    ''' </summary>
    Public Sub New()
        aktief = True
        editdate = DateTime.Now
    End Sub
    ''' <summary>
    ''' Attaches the context, applies the default tax system, starts the three detail lists as
    ''' belonging to a new master, and sets default trading terms with Invoice allocation mode.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx
        Me.setTaxsystem(ddx.DefaultTaxSystem)
        AddressList.NewMaster()
        Discounts.NewMaster()
        Contacts.NewMaster()
        deliverytime = 3
        payment_day_target = 1
        lead_time_days = 7
        is_vat_registered = True
        allocation_type = SupplierAllocationModes.Invoice
        is_po_approval_required = True
        min_order_value = 0
    End Sub

    ''' <summary>
    ''' Returns a supplier only when exactly one case-insensitive match exists; zero or several
    ''' matches fall through to the Create branch, or to Nothing when Create is False. An empty or
    ''' null code returns Nothing straight away.
    ''' </summary>
    Public Shared Function forSupplierCode(ByVal ddx As MelreDorContext, ByVal SupplierCode As String, Optional ByVal Create As Boolean = False) As Crmaster
        If String.IsNullOrEmpty(SupplierCode) Then Return Nothing
        ' Codes longer than 20 characters are cut to their first 20 before the search, so a
        ' 25-character code matches and creates on its prefix.
        SupplierCode = Left(SupplierCode, 20)
        Dim ddq As New MelreDorQuery(Of Crmaster)(ddx)
        ddq.addWhereStringInsensitive("crcode", SupplierCode)
        ddq.Run()
        If ddq.List.Count = 1 Then Return ddq.List(0)
        If Create Then
            Dim s As New Crmaster
            s.Init(ddx)
            s.crcode = SupplierCode
            s.nameregistered = SupplierCode
            s.nametrading = SupplierCode
            ' The new supplier is saved at once through the given context, with the code used for
            ' both names.
            ddx.Save(s)
            Return s
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Sums debit minus credit for rows dated up to and including the given date, which defaults to
    ''' today, then flips the sign so money owed shows positive. For example, debits of 100 and
    ''' credits of 250 give -150 and return 150. No rows gives a null sum, which becomes 0.
    ''' </summary>
    Shared Function BalanceAtDate(ByVal ddx As MelreDorContext, ByVal supplierno As Integer, Optional ByVal datum As Date? = Nothing) As Decimal
        If datum Is Nothing Then datum = Today
        Dim result = ddx.getSQLvalueDecimal("SELECT sum(DEBIT-credit) FROM crdetail WHERE creditorno = @suppno AND purdate <= @sdate", _
                                          New With {.suppno = supplierno, .sdate = datum})
        If result Is Nothing Then result = 0
        Return result * Decimal.MinusOne
    End Function

    Private _BalanceOnStatementDate As Decimal?
    Public ReadOnly Property BalanceOnStatementDate As Decimal
        Get
            If _BalanceOnStatementDate IsNot Nothing Then Return CDec(_BalanceOnStatementDate)
            ' A null statement_date is passed through, and BalanceAtDate then uses today.
            _BalanceOnStatementDate = BalanceAtDate(_ddx, Me.creditorno, statement_date)
            Return CDec(_BalanceOnStatementDate)
        End Get
    End Property

    Private _balance As Decimal?
    'A negative balance here for crmaster means we owe supplier
    Public Overridable ReadOnly Property Balance As Decimal
        Get
            If _balance IsNot Nothing Then Return CDec(_balance)
            ' Unlike BalanceAtDate there is no date limit and no sign flip, so this is negative
            ' when money is owed; BalanceR gives the flipped value.
            Dim balanceValue = _ddx.getSQLvalueDecimal("SELECT sum(DEBIT-credit) FROM crdetail WHERE creditorno = " & creditorno)
            If balanceValue Is Nothing Then balanceValue = 0
            _balance = balanceValue
            Return CDec(balanceValue)
        End Get
    End Property

    Public ReadOnly Property BalanceR As Decimal
        Get
            Return Balance * Decimal.MinusOne
        End Get
    End Property
    Public ReadOnly Property BalanceReconStatementDiff As Decimal
        Get
            ' For example, a statement balance of 1000, a reconciled balance of 900 and 50
            ' disputed give 150.
            Return Me.statementbalance - Me.ReconBalanceFromOurBalance + DisputedAmount
        End Get
    End Property
    Public ReadOnly Property AmountOnSupplierStatementNotOnOurs As Decimal
        Get
            ' Counts supplier statement lines not yet tied to a reconciliation, as credit minus
            ' debit, with 0 when there are none. The value is not cached, so it is queried on
            ' every read.
            Return _ddx.getSQLvalueDecimal("select sum(credit-debit) from CR_SUPPLIERSTATEMENT_DETAIL where supplierno = @supplierno AND CR_RECONNO is null", New With {.supplierno = creditorno}).GetValueOrDefault(0)
        End Get
    End Property


    ''' <summary>
    ''' Adds credit minus debit for unreconciled rows in the outstanding-invoice, goods-not-received
    ''' and do-not-pay categories, plus the statement-only amount. It is recomputed on each read.
    ''' </summary>
    Public ReadOnly Property DisputedAmount As Decimal
        Get
            Dim result As Decimal = 0
            For Each detail In _unreconciled_recon_details
                If detail.crrekonno = Crrecondescriptions.Less_outstanding_invoices _
                Or detail.crrekonno = Crrecondescriptions.Less_goods_not_received Then
                    result = result + (detail.credit - detail.debit)
                End If
                If detail.crrekonno = Crrecondescriptions.DoNotPayRts Then
                    result = result + (detail.credit - detail.debit)
                End If
            Next
            result = result + AmountOnSupplierStatementNotOnOurs
            Return result

        End Get
    End Property

    Private __unreconciled_recon_details As MelreDorBindingList(Of Crdetail) = Nothing

    ''' <summary>
    ''' Loads, once until Calc clears it, the supplier's ledger rows dated up to the statement date,
    ''' or up to today when none is set, that are not marked reconciled. DisputedAmount,
    ''' AmountPayable and ReconBalanceFromOurBalance all read this one list.
    ''' </summary>
    Private ReadOnly Property _unreconciled_recon_details As MelreDorBindingList(Of Crdetail)
        Get
            If __unreconciled_recon_details IsNot Nothing Then Return __unreconciled_recon_details
            Dim ddq As New MelreDorQuery(Of Crdetail)(_ddx)
            ddq.AddWhere("creditorno", creditorno)
            If statement_date Is Nothing Then
                ddq.AddWhere("purdate", "<=", Today)
            Else
                ddq.AddWhere("purdate", "<=", statement_date)
            End If
            ddq.AddWhere("crrekonno", "<>", Crrecondescriptions.Reconciled)
            ddq.Run()
            __unreconciled_recon_details = ddq.List
            Return ddq.List
        End Get
    End Property

    Private _AmountPayable As Decimal?
    Public ReadOnly Property AmountPayable As Decimal
        Get
            If _AmountPayable IsNot Nothing Then Return CDec(_AmountPayable)
            Dim result As Decimal
            Dim balMovements As Decimal = Me.statementbalance
            For Each detail In _unreconciled_recon_details
                ' The row's own sign is dropped, and the factor from
                ' SupplierStatementBalanceEffect decides the direction. For example, a row with
                ' debit 200 and a factor of -1 lowers the total by 200.
                balMovements += (Math.Abs(detail.credit - detail.debit) * Crrecondescriptions.SupplierStatementBalanceEffect(detail.crrekonno))
            Next
            result = New Decimal
            result = balMovements
            result = result + AmountOnSupplierStatementNotOnOurs
            _AmountPayable = result
            Return result
        End Get
    End Property

    Private _ReconBalanceFromOurBalance As Decimal?

    Public ReadOnly Property ReconBalanceFromOurBalance As Decimal
        Get
            If _ReconBalanceFromOurBalance IsNot Nothing Then Return CDec(_ReconBalanceFromOurBalance)
            ' The starting point is our balance at the statement date, with money owed positive.
            Dim result As Decimal = BalanceOnStatementDate
            'we start with our balance... and just add/subtract stuff - like minus the invoices that were supposed to be paid
            For Each detail In _unreconciled_recon_details
                ' Unreconciled credit rows are taken off the balance; the listed categories leave
                ' it as it is, and every other category adds the row's absolute amount.
                If detail.crrekonno = Crrecondescriptions.UnReconciled And detail.credit > 0 Then
                    'there are still some invoices that supplier counts but we haven't paid
                    result = result - Math.Abs(detail.debit - detail.credit)
                ElseIf detail.crrekonno = Crrecondescriptions.Reconciled _
                OrElse detail.crrekonno = Crrecondescriptions.DoNotPayRts _
                OrElse detail.crrekonno = Crrecondescriptions.Plus_credit_note_not_due_now _
                OrElse detail.crrekonno = Crrecondescriptions.Minus_invoices_not_due_now Then
                    'we are ok
                Else
                    result = result + Math.Abs(detail.debit - detail.credit)
                End If
            Next
            _ReconBalanceFromOurBalance = result
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Drops all five cached values so the next read queries the database again, then raises a
    ''' change notice under the name "Calc".
    ''' </summary>
    Public Sub Calc()
        __unreconciled_recon_details = Nothing
        _AmountPayable = Nothing
        _balance = Nothing
        _BalanceOnStatementDate = Nothing
        _ReconBalanceFromOurBalance = Nothing
        Me.PropertyHasChanged("Calc")
    End Sub

    Private Sub Crmaster_AfterLoad() Handles Me.AfterLoad
        ' Records loaded without a tax system receive the context default.
        If Not Me.taxsystemno.HasValue Then Me.setTaxsystem(_ddx.DefaultTaxSystem)
    End Sub

    ''' <summary>
    ''' Before a modified record is saved, the edit time is always stamped, and the editing user
    ''' only when the context has an active user.
    ''' </summary>
    Private Sub Crmaster_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        If _ddx.ActiveUser IsNot Nothing Then
            usereditno = _ddx.ActiveUser.empno
        End If
        editdate = DateTime.Now
    End Sub

    ''' <summary>
    ''' Opens its own context rather than taking one, and matches the code exactly, unlike the
    ''' case-insensitive forSupplierCode; zero or several matches give Nothing.
    ''' </summary>
    Public Shared Function SupplierNoforCrCode(ByVal crcode As String) As Integer?

        If crcode Is Nothing Then Return Nothing

        Dim ddx As MelreDorContext = Main.newMelreDorContext
        Dim ddq As New MelreDorQuery(Of Crmaster)(ddx)
        ddq.AddWhere("crcode", crcode)
        ddq.Run()
        If ddq.List.Count = 1 Then Return ddq.List(0).creditorno
        Return Nothing


    End Function

    ''' <summary>
    ''' The total of debit amounts dated up to asof is the pool that AutoAllocate spreads over
    ''' credit rows; no rows gives 0.
    ''' </summary>
    Public Function ToAllocate(ByVal ddx As MelreDorContext, ByVal asof As Date) As Decimal
        Dim debitos As Decimal? = ddx.getSQLvalueDecimal("SELECT sum(debit) FROM crdetail WHERE creditorno = @creditorno AND purdate <= @asof",
                                                         New With {.creditorno = creditorno, .asof = asof})
        If debitos Is Nothing Then debitos = 0
        Return debitos
    End Function


    Public Sub AutoAllocate(ByVal ddx As MelreDorContext, ByVal asof As Date)
        ' Suppliers in Invoice allocation mode are never auto-allocated.
        If allocation_type = SupplierAllocationModes.Invoice Then Exit Sub
        Dim invoices As Decimal = ToAllocate(ddx, asof)

        If invoices = 0 Then
            ' With nothing to allocate, every nonzero allocation for the supplier is reset,
            ' whatever its date, and the method returns before any save batch is opened.
            ddx.runSQL("UPDATE Crdetail SET allocation=0 WHERE creditorno=@creditorno AND NOT allocation = 0",
                       New With {.creditorno = creditorno})
            Exit Sub
        End If
        Dim amount = invoices
        ' The row saves below are grouped between this call and EndSave.
        ddx.BeginSave(False, False, Nothing, Nothing)

        ' make a list of remove
        'and create a dictoinary
        Dim rts = ddx.getSQLvalues("select rtsno,grvno,SUPPLIERNO,TOTAL_INC from ST_RETURN_TO_SUPPLIER WHERE SUPPLIERNO = @supplierno AND grvno is not null",
                                   New With {.supplierno = creditorno})
        Dim invno_to_rtsvalue As New Dictionary(Of Integer, Decimal)
        ' Return-to-supplier totals are summed per goods-received number, so two returns of 40 and
        ' 80 against the same GRV give 120.
        For Each rec In rts
            Dim invno As Integer = CInt(rec("grvno"))
            If Not invno_to_rtsvalue.ContainsKey(invno) Then invno_to_rtsvalue(invno) = 0
            invno_to_rtsvalue(invno) += rec("total_inc")
        Next


        ' Only credit rows up to asof, oldest first, so the later pass fills the oldest rows
        ' first.
        Dim ddq As New MelreDorQuery(Of Crdetail)(ddx)
        ddq.AddWhere("creditorno", creditorno)
        ddq.AddWhere("purdate", "<=", asof)
        ddq.AddCustomWhere("credit > 0")
        ddq.AddOrderBy("purdate ASC")
        ddq.Run()

        ' Allocations start from zero so that earlier runs do not carry over.
        For Each c In ddq.List
            c.SuspendPropertyChangeEvent()
            c.allocation = 0
        Next

        'next two for loops to make sure all GRVs get settled first
        For Each c In ddq.List
            If c.module_ <> "GRV" Then
                Continue For
            End If

            ' First pass: reconciled GRV rows that have returns get the smaller of their credit
            ' and the return total. For example, a credit of 500 with 120 returned and a pool of
            ' 1000 sets the allocation to 120 and leaves 880.
            If invno_to_rtsvalue.ContainsKey(c.docrefno) Then
                Dim rtsvalue = invno_to_rtsvalue(c.docrefno)
                If amount > 0 And c.credit > 0 And c.crrekonno = Crrecondescriptions.Reconciled Then
                    c.allocation = Math.Min(c.credit, rtsvalue)
                    amount -= c.allocation
                End If
            End If
        Next

        For Each c In ddq.List
            ' Second pass: rows not yet fully covered get their first-pass share added back to the
            ' pool before taking the smaller of credit and pool. Continuing the example, the pool
            ' goes back to 1000, the GRV row takes 500 and leaves 500, so a following 700 invoice
            ' gets 500 and later rows stay 0.
            If amount > 0 And c.credit > 0 And c.crrekonno = Crrecondescriptions.Reconciled And c.allocation < c.credit Then
                amount += c.allocation
                c.allocation = Math.Min(c.credit, amount)
                amount -= c.allocation
            End If
        Next

        ' Every credit row in the query is saved, including rows left at zero.
        For Each c In ddq.List
            ddx.Save(c)
        Next
        ddx.EndSave(False)
    End Sub

    Public Overloads Function isValid() As Boolean
        ' Checks run in order and stop at the first failure, which sets _error and marks the
        ' column. The uniqueness check ignores case and leaves out this record's own number.
        ClearErrors()
        If String.IsNullOrEmpty(crcode) Then
            _error = "SupplierCode must be filled in"
            SetColumnError("crcode", _error)
            Return False
        End If
        If String.IsNullOrEmpty(nametrading) Then
            _error = "Trading Name required"
            SetColumnError("nametrading", _error)
            Return False
        End If
        If _ddx.getSQLvalue("select count(*) from crmaster where lower(crcode) = lower(@crcode) and creditorno <> @creditorno",
                           New With {.crcode = crcode, .creditorno = creditorno}) > 0 Then
            _error = "SupplierCode not unique"
            SetColumnError("crcode", _error)
            Return False
        End If
        _error = ""
        Return True
    End Function


    Public ReadOnly Property Order_Emails As List(Of MailAddress)
        Get
            Dim result As New List(Of MailAddress)
            If Me.email_orders Is Nothing Then Return result
            ' Entries are split on semicolons, and any entry that MailAddress rejects, such as an
            ' empty one after a trailing semicolon, is skipped without error; a null field gives
            ' an empty list.
            For Each addr In Me.email_orders.Split(CChar(";"))
                Dim adr As MailAddress = Nothing
                Try
                    adr = New MailAddress(addr)
                    result.Add(adr)
                Catch ex As Exception
                End Try
            Next
            Return result
        End Get
    End Property
    Public ReadOnly Property Admin_Emails As List(Of MailAddress)
        Get
            Dim result As New List(Of MailAddress)
            If Me.email_admin Is Nothing Then Return result
            ' Parsed the same way as the order addresses.
            For Each addr In Me.email_admin.Split(CChar(";"))
                Dim adr As MailAddress = Nothing
                Try
                    adr = New MailAddress(addr)
                    result.Add(adr)
                Catch ex As Exception
                End Try
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property BillingAddress As Crmasteraddress
        Get
            ' Queries on every read and returns the first billing address found, or Nothing when
            ' there is no context or no match.
            If _ddx Is Nothing Then Return Nothing
            Dim ddq As New MelreDorQuery(Of Crmasteraddress)(_ddx)
            ddq.AddWhere("Addresstypeno", Common.C_Addresstype.Billing(_ddx).addresstypeno)
            ddq.AddWhere("creditorno", creditorno)
            ddq.Run()
            If ddq.List.Count = 0 Then
                Return Nothing
            End If
            Return ddq.List(0)
        End Get

    End Property


    Public ReadOnly Property DeliveryAddress As Crmasteraddress
        Get
            ' Same lookup as BillingAddress, filtered on the delivery address type.
            If _ddx Is Nothing Then Return Nothing
            Dim ddq As New MelreDorQuery(Of Crmasteraddress)(_ddx)
            ddq.AddWhere("Addresstypeno", Common.C_Addresstype.Delivery(_ddx).addresstypeno)
            ddq.AddWhere("creditorno", creditorno)
            ddq.Run()
            If ddq.List.Count = 0 Then
                Return Nothing
            End If
            Return ddq.List(0)
        End Get
    End Property


    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' The transport id is the supplier code, so it is resolved back without creating a record,
        ' returning the creditorno or Nothing.
        Dim resultv = Crmaster.forSupplierCode(ddx, id, False)
        If resultv Is Nothing Then Return Nothing
        Return resultv.creditorno
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return crcode
    End Function


    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Return TransportDictionary(Of Crmaster)(Me)
    End Function

    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        ' Change events are held back while the dictionary values are applied, then resumed.
        Me.SuspendPropertyChangeEvent()
        BaseLoadFromTransportableDictionary(Of Crmaster)(Me, d)
        Me.ResumePropertyChangeEvent()
    End Sub

End Class
End Namespace
