' Models one till cash-up: counted denominations, payment-method totals and float movements for a
' single till, or for a group of linked tills when no single till is set. On load it fills the
' linked-till list and one list of count rows, then splits those rows by type into four lists.
' Reset and LoadSystemTotals pick the matching rows from the parent cash-up's summary to get the
' system-side figures. Calc derives every counted total and the difference from them. The
' PropertyChanged handler reruns Calc with change events suspended, and AfterSave writes both
' detail lists back.
Imports melredor.DD


Namespace Invoice
Public Class Inv_Cashup_Till
    Inherits DD.Invoice.Inv_Cashup_Till
    ''' <summary>
    ''' Holds "S" by default. Reset copies vouchers and the summed system total only in "S"; Init
    ''' records the start transaction number only in "C".
    ''' </summary>
    Private Property CashUpMode As String = "S"
    ''' <summary>
    ''' Highest uncashed till transaction number at Init time in "C" mode, or 0 when the till has no
    ''' such transactions.
    ''' </summary>
    Private CountedTotal_TillTransactionNo_AtStart As Int64

    Public Sub New()
        MyBase.New

    End Sub

#Region "Linked Tills"
    ''' <summary>
    ''' Detail rows keyed on "cashuptillno". A non-empty loaded list switches Reset,
    ''' LoadSystemTotals and the float sum from the single tillno to these tills.
    ''' </summary>
    Public LinkedTills As New MelreDorDetailBindingList(Of Inv_Cashup_Till, Inv_Cashup_Till_Link)("cashuptillno", Me, Nothing)
#End Region


#Region "header counters"
    ''' <summary>
    ''' Holds every count row of all types and is the only list that is loaded, saved or deleted
    ''' from. The four typed lists below hold the same objects.
    ''' </summary>
    Private WithEvents RowCounters As New MelreDorDetailBindingList(Of Inv_Cashup_Till, Inv_Cashup_Till_Count)("cashuptillno", Me, Nothing)

    Public WithEvents CreditCardCounters As New MelreDorBindingList(Of Inv_Cashup_Till_Count)
    Public WithEvents DebitCardCounters As New MelreDorBindingList(Of Inv_Cashup_Till_Count)
    Public WithEvents EFTCounters As New MelreDorBindingList(Of Inv_Cashup_Till_Count)
    Public WithEvents OtherCounters As New MelreDorBindingList(Of Inv_Cashup_Till_Count)

    Public Property CountOfCreditCardCounters() As Integer
        Get
            Return CreditCardCounters.Count
        End Get
        Set(ByVal value As Integer)
            ' Adds or removes typed rows until the list holds exactly value entries, then raises
            ' the change for the bound count.
            EnsureCountersByTypeInto(value, "creditcard", CreditCardCounters)
            PropertyHasChanged("CountOfCreditCardCounters")
        End Set
    End Property

    Public Property CountOfDebitCardCounters() As Integer
        Get
            Return DebitCardCounters.Count
        End Get
        Set(ByVal value As Integer)
            EnsureCountersByTypeInto(value, "debitcard", DebitCardCounters)
            PropertyHasChanged("CountOfDebitCardCounters")
        End Set
    End Property

    Public Property CountOfEFTCounters() As Integer
        Get
            Return EFTCounters.Count
        End Get
        Set(ByVal value As Integer)
            EnsureCountersByTypeInto(value, "eft", EFTCounters)
            PropertyHasChanged("CountOfEFTCounters")
        End Set
    End Property

    Public Property CountOfOtherCounters() As Integer
        Get
            Return OtherCounters.Count
        End Get
        Set(ByVal value As Integer)
            EnsureCountersByTypeInto(value, "other", OtherCounters)
            PropertyHasChanged("CountOfOtherCounters")
        End Set
    End Property
#End Region

#Region "Tillno Display Functions"

    ''' <summary>
    ''' Lists this record's own tillno first, then each linked till's tillno. It loads the linked
    ''' list first so the links are present even before AfterLoad has run.
    ''' </summary>
    Public Function GetTillNos() As List(Of Int32)
        Dim tills = New List(Of Int32)
        If Me.tillno IsNot Nothing Then tills.Add(Me.tillno.Value)
        Me.LinkedTills.Load(_ddx, False)
        For Each lnk In Me.LinkedTills
            ' Calls .Value without a HasValue check, so a link with no tillno throws here.
            tills.Add(lnk.tillno.Value)
        Next
        Return tills
    End Function

    Public ReadOnly Property TillNos() As String
        Get
            Try
                Dim tills = GetTillNos()
                ' Joins the numbers with commas, e.g. own till 3 with links 5 and 7 gives "3,5,7".
                ' Any exception while loading or reading the links turns into "ERR".
                Return String.Join(",", tills)
            Catch ex As Exception
                Return "ERR"
            End Try
        End Get
    End Property

    Public ReadOnly Property BranchName() As String
        Get
            ' A record with no branch covers all branches.
            If Me.branchno Is Nothing Then Return "All"
            Return Me.Branch.branch_name
        End Get
    End Property

#End Region

    Public ReadOnly Property CashExcludingFloat() As Decimal
        Get
            Return Me.amount_cash - Me.float_start
        End Get
    End Property

    Public ReadOnly Property CashExcludingCurrentFloat() As Decimal
        Get
            Return Me.amount_cash - Me.float_end
        End Get
    End Property

    Public ReadOnly Property CountedTotalExcludingFloat() As Decimal
        Get
            Return Me.total - Me.float_start
        End Get
    End Property

    ''' <summary>
    ''' Loading must happen in this order: RowCounters must be filled before the typed lists are
    ''' built from it.
    ''' </summary>
    Private Sub Inv_Cashup_Till_AfterLoad() Handles Me.AfterLoad
        'load linked tills
        LinkedTills.Load(_ddx, False)
        RowCounters.Load(_ddx, False)
        ' Gives each typed list only rows whose type matches exactly. Rows with any other type
        ' stay only in RowCounters.
        LoadCountersByTypeInto("creditcard", CreditCardCounters)
        LoadCountersByTypeInto("debitcard", DebitCardCounters)
        LoadCountersByTypeInto("eft", EFTCounters)
        LoadCountersByTypeInto("other", OtherCounters)
    End Sub

    Private Sub Inv_Cashup_Till_AfterSave() Handles Me.AfterSave
        'save changes to linked tills from CashUpTill artefact only
        LinkedTills.Save(_ddx)
        ' Counter rows are saved through RowCounters only, so rows added or deleted through the
        ' typed lists reach the database through it.
        RowCounters.Save(_ddx)
    End Sub

    ''' <summary>
    ''' Sets the parent cash-up, mode and context before loadTill and Reset, because Reset reads
    ''' tillno, branchno, Cashup_ and _ddx.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext, ByVal tillno As Integer, ByVal branchno As Integer, ByVal main As Inv_Cashup_Main, ByVal mode As String)
        Me.setCashup_(main)
        Me.CashUpMode = mode
        _ddx = ddx
        Me.branchno = branchno
        Me.tillno = tillno
        Me.loadTill(False, False)
        ' Starts a fresh detail list for the counters of this new record.
        RowCounters.NewMaster()
        Me.Reset()
        If Me.CashUpMode = "C" Then Me.CountedTotal_TillTransactionNo_AtStart = GetLastTillTransactionNo(ddx, tillno)
    End Sub

    Private Function GetLastTillTransactionNo(ByVal ddx As MelreDorContext, ByVal tillno As Int64) As Int64
        ' Looks only at transactions not yet tied to a cash-up, and returns 0 when there are none.
        Return ddx.getSQLvalueLong("select max(tilltransno) from INV_TILL_TRANSACTION where tillno = @tillno and cashupno is null", New With {.tillno = tillno}).GetValueOrDefault(0)
    End Function

    ''' <summary>
    ''' Builds a record with no single tillno, so Reset sums floats and summary rows over
    ''' LinkedTills. The branch comes from the parent cash-up when one is given.
    ''' </summary>
    Public Sub InitCombined(ByVal ddx As MelreDorContext, ByVal main As Inv_Cashup_Main, ByVal mode As String)
        Me.setCashup_(main)
        If main IsNot Nothing Then Me.branchno = main.branchno
        Me.CashUpMode = mode
        _ddx = ddx
        Me.branchno = Me.branchno
        Me.LinkedTills.NewMaster()
        RowCounters.NewMaster()
        Me.Reset()
    End Sub


#Region "Reset Logic"
    'the logic here is the same as in DD_INV_CashupTill.Reset, but runs client-side so can work dynamically
    'in the change of scope (i.e. till only -> till + linked tills, or select different tillno, etc.)
    'so no need to reload changes from db till they are saved
#Region "Add all linked tills in one go"
    ''' <summary>
    ''' Creates a link for every till in the cash-up summary that is not already linked. It returns
    ''' silently when there is no parent cash-up.
    ''' </summary>
    Public Sub AddAllTills(ByVal ddx As MelreDorContext)
        If Me.Cashup_ Is Nothing Then Exit Sub
        If Me.Cashup_.Summary Is Nothing Then Me.Cashup_.LoadSummary(_ddx)

        ' Seeded with the existing links, and grown as tills are added, so each tillno is linked
        ' at most once.
        Dim tills As New HashSet(Of Integer)
        Me.LinkedTills.Load(ddx, False)
        For Each lnk In Me.LinkedTills
            If lnk.tillno.HasValue Then tills.Add(lnk.tillno.Value)
        Next

        For Each row In Me.Cashup_.Summary
            If row.tillno.HasValue Then
                If tills.Contains(row.tillno.Value) Then Continue For
                ' AddTill calls Reset after each link, so the totals are recalculated once per
                ' till added.
                Me.AddTill(ddx, row.tillno.Value)
                tills.Add(row.tillno.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads existing links before adding so the new link joins the stored list, then calls Reset
    ''' so floats and system totals include the new till.
    ''' </summary>
    Public Sub AddTill(ByVal ddx As MelreDorContext, ByVal tillno As Integer)
        LinkedTills.Load(ddx, False)
        Dim lnk = New Inv_Cashup_Till_Link
        lnk._ddx = ddx
        lnk.setCashuptill(Me)
        lnk.tillno = tillno
        LinkedTills.Add(lnk)
        Me.Reset()
    End Sub
#End Region

    Public Sub Reset()
        'full refresh of cashuptill data, e.g. after selecting a different master cashup_no or after re-assigning scope
        'reset float_end to float_start
        Dim preservefloat_end As Boolean = (Me.float_end > 0)
        If Me.tillno IsNot Nothing Then
            'load float from tillno
            loadTill(False, False)
            If Not preservefloat_end Then Me.float_end = Me.Till.float_amount
            Me.float_start = Me.Till.float_amount
        Else
            'if no single tillno, sum to give float from all LinkedTills
            If Not preservefloat_end Then Me.float_end = 0
            Me.float_start = 0
            ' Linked tills are summed as they are in memory. This loop does not load LinkedTills
            ' first.
            For Each lnk In Me.LinkedTills
                lnk.loadTill(False, False)
                If Not preservefloat_end Then Me.float_end += lnk.Till.float_amount
                Me.float_start += lnk.Till.float_amount
            Next
        End If
        'load into cashup any artefact rows so that they can taken into account
        Dim dmain As New Inv_Cashup_Main
        ' Picks the cash-up whose summary is used: the stored one when cashup_no is set, else one
        ' already in memory, else a new blank cash-up for today, this till and this branch.
        If Me.cashup_no IsNot Nothing Then
            'load only if a cashupno is selected, where INV_Cashup_till already created with this cashupno: avoid over-load of next cashup
            Me.loadCashup_(False, False)
            dmain = Me.Cashup_
        Else
            'combined cashuptill being used: if INV_Cashup_till already created with this cashupno, then get the one in memory
            If Me.isloadedCashup_ Then
                dmain = Me.Cashup_
            Else
                'otherwise, create blank cashup for the tillno/branchno
                dmain.Init(_ddx, Date.Today, Me.tillno, Me.branchno)
            End If
        End If

        If dmain.Summary Is Nothing Then dmain.LoadSummary(_ddx)

        'work out voucher redeemed and payouts for this cashup
        Dim total As Decimal = 0
        Dim totalvouchers As Decimal = 0
        Dim totalpayouts As Decimal = 0
        Dim rows As New List(Of Queries.CashupSummary)

        'which rows in cashup summary apply:
        '  - if cashuptill linked to one tillno: match the row's tillno on this
        '  - if CashuptillLinks is used, then sum all tillnos according to the summary
        For Each row In dmain.Summary
            ' A row matches if its tillno equals any linked till. Nullable comparisons give
            ' Nothing when either side is null, so rows with no tillno never match.
            If Me.LinkedTills.IsLoaded AndAlso Me.LinkedTills.Count > 0 Then
                For Each lnk In Me.LinkedTills
                    If row.tillno = lnk.tillno Then
                        rows.Add(row)
                    End If
                Next
            Else
                If row.tillno = Me.tillno Then
                    rows.Add(row)
                End If
            End If
        Next

        For Each row In rows
            total += row.total
            totalvouchers += row.voucher
            ' Summary payouts are summed as given and negated below, so they reduce the header
            ' total. For example, payouts of 30 become amount_payout -30.
            totalpayouts += row.payout
        Next

        If Me.CashUpMode = "S" Then
            Me.amount_voucher = totalvouchers
            Me.amount_payout = totalpayouts * -1
            Me.TillTransTotal = total
        Else
            Me.amount_payout = totalpayouts * -1
            ' Outside "S" mode the system total is taken from the current counted total rather
            ' than from the summary, before Calc recomputes total.
            Me.TillTransTotal = Me.total '(so no diff)
        End If

        Me.Calc()
    End Sub
#End Region

    Public Property SystemCashAtTill() As Decimal
    Public Property SystemCardTotal() As Decimal

    ''' <summary>
    ''' Uses the same cash-up choice and row matching as Reset. It only fills the two system
    ''' properties and changes no stored amounts.
    ''' </summary>
    Public Sub LoadSystemTotals()
        'same logic as reset, but only refresh system totals
        Dim dmain As New Inv_Cashup_Main
        If Me.cashup_no IsNot Nothing Then
            Me.loadCashup_(False, False)
            dmain = Me.Cashup_
        Else
            If Me.isloadedCashup_ Then
                dmain = Me.Cashup_
            Else
                dmain.Init(_ddx, Date.Today, Me.tillno, Me.branchno)
            End If
        End If
        If dmain.Summary Is Nothing Then dmain.LoadSummary(_ddx)
        Dim rows As New List(Of Queries.CashupSummary)

        'which rows in cashup summary apply:
        '  - if cashuptill linked to one tillno: match the row's tillno on this
        '  - if CashuptillLinks is used, then sum all tillnos according to the summary
        For Each row In dmain.Summary
            If Me.LinkedTills.IsLoaded AndAlso Me.LinkedTills.Count > 0 Then
                For Each lnk In Me.LinkedTills
                    If row.tillno = lnk.tillno Then
                        rows.Add(row)
                    End If
                Next
            Else
                If row.tillno = Me.tillno Then
                    rows.Add(row)
                End If
            End If
        Next
        Me.SystemCashAtTill = 0
        Me.SystemCardTotal = 0
        For Each row In rows
            Me.SystemCashAtTill += row.CashAtTill
            ' Card total here is debit plus credit card only. For example, rows with 40+60 debit
            ' and 100 credit give 200.
            Me.SystemCardTotal += row.debitcard + row.creditcard
        Next
    End Sub


    Private Sub Inv_Cashup_Till_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        'set new row values
        edit_datetime = Date.Today
        If _ddx.ActiveUser IsNot Nothing Then
            edit_userno = _ddx.ActiveUser.empno
        End If
    End Sub

#Region "Calcs"

    ''' <summary>
    ''' Computed by Calc. The setter raises a change so bound views refresh.
    ''' </summary>
    Public Property TotalDiff() As Decimal
        Get
            Return Me._TotalDiff
        End Get
        Set(ByVal value As Decimal)
            Me._TotalDiff = value
            PropertyHasChanged("TotalDiff")
        End Set
    End Property
    Private _TotalDiff As Decimal

    ''' <summary>
    ''' System-side total that TotalDiff compares against. Its setter raises no change event.
    ''' </summary>
    Public Property TillTransTotal() As Decimal
        'amount of total for a linked till or series of linked tills according to system sales
        Get
            Return Me._TillTransTotal
        End Get
        Set(ByVal value As Decimal)
            Me._TillTransTotal = value
        End Set
    End Property
    Private _TillTransTotal As Decimal

    ''' <summary>
    ''' Each denomination amount is face value times quantity, e.g. 3 x 50 = 150 and 4 x 0.2 = 0.8.
    ''' Decimal literals keep the cent values exact.
    ''' </summary>
    Public Sub Calc()
        Me.cash_200_amt = 200 * Me.cash_200_qty
        Me.cash_100_amt = 100 * Me.cash_100_qty
        Me.cash_50_amt = 50 * Me.cash_50_qty
        Me.cash_20_amt = 20 * Me.cash_20_qty
        Me.cash_10_amt = 10 * Me.cash_10_qty
        Me.cash_5_amt = 5 * Me.cash_5_qty
        Me.cash_2_amt = 2 * Me.cash_2_qty
        Me.cash_1_amt = 1 * Me.cash_1_qty
        Me.cash_c50_amt = 0.5D * Me.cash_c50_qty
        Me.cash_c20_amt = 0.2D * Me.cash_c20_qty
        Me.cash_c10_amt = 0.1D * Me.cash_c10_qty
        Dim t As Decimal = 0
        t = Me.cash_200_amt
        t += Me.cash_100_amt
        t += Me.cash_50_amt
        t += Me.cash_20_amt
        t += Me.cash_10_amt
        t += Me.cash_5_amt
        t += Me.cash_2_amt
        t += Me.cash_1_amt
        t += Me.cash_c50_amt
        t += Me.cash_c20_amt
        t += Me.cash_c10_amt
        Me.cash_total_counted = t

        Me.float_200_amt = 200 * Me.float_200_qty
        Me.float_100_amt = 100 * Me.float_100_qty
        Me.float_50_amt = 50 * Me.float_50_qty
        Me.float_20_amt = 20 * Me.float_20_qty
        Me.float_10_amt = 10 * Me.float_10_qty
        Me.float_5_amt = 5 * Me.float_5_qty
        Me.float_2_amt = 2 * Me.float_2_qty
        Me.float_1_amt = 1 * Me.float_1_qty
        Me.float_c50_amt = 0.5D * Me.float_c50_qty
        Me.float_c20_amt = 0.2D * Me.float_c20_qty
        Me.float_c10_amt = 0.1D * Me.float_c10_qty
        t = Me.float_200_amt
        t += Me.float_100_amt
        t += Me.float_50_amt
        t += Me.float_20_amt
        t += Me.float_10_amt
        t += Me.float_5_amt
        t += Me.float_2_amt
        t += Me.float_1_amt
        t += Me.float_c50_amt
        t += Me.float_c20_amt
        t += Me.float_c10_amt
        Me.float_total_counted = t

        'total counter'd amounts for payment methods - will be sums
        If Me.CreditCardCounters.Count > 0 Then
            t = 0
            For Each c In Me.CreditCardCounters
                t += c.amount
            Next
            Me.amount_creditcard = t
        End If
        If Me.DebitCardCounters.Count > 0 Then
            t = 0
            For Each c In Me.DebitCardCounters
                t += c.amount
            Next
            Me.amount_debitcard = t
        End If
        If Me.EFTCounters.Count > 0 Then
            t = 0
            For Each c In Me.EFTCounters
                t += c.amount
            Next
            ' EFT counter sums go into amount_directbank.
            Me.amount_directbank = t
        End If


        If Me.OtherCounters.Count > 0 Then
            t = 0
            For Each c In Me.OtherCounters
                t += c.amount
            Next
            Me.amount_other = t
        End If

        ' Header total adds cash, cheque, credit, debit, other, voucher and the already negative
        ' payout.
        t = 0
        t += Me.amount_cash
        t += Me.amount_cheque
        t += Me.amount_creditcard
        t += Me.amount_debitcard
        t += Me.amount_other
        t += Me.amount_voucher
        t += Me.amount_payout
        Me.total = t
        ' Caps float_end at the total when both are non-zero. For example, total 150 with
        ' float_end 200 leaves float_end 150.
        If Me.float_end <> 0 And Me.total <> 0 And Me.float_end > Me.total Then Me.float_end = Me.total
        ' Example: total 1200, float_start 200 and TillTransTotal 980 give a difference of 20.
        Me.TotalDiff = Me.total - Me.float_start - Me.TillTransTotal
        Me.FloatIncrease = Me.float_end - Me.float_start
        Me.CashToBank = Me.total - Me.float_end
    End Sub

    Public Property CashToBank() As Decimal
        Get
            Return Me._CashToBank
        End Get
        Set(ByVal value As Decimal)
            Me._CashToBank = value
            ' Lower-case name is what the PropertyChanged handler matches to work float_end back
            ' from an edited cash-to-bank amount.
            PropertyHasChanged("cashtobank")
        End Set
    End Property
    Private _CashToBank As Decimal

    Public Property FloatIncrease() As Decimal
        Get
            Return Me._FloatIncrease
        End Get
        Set(ByVal value As Decimal)
            Me._FloatIncrease = value
            ' Lower-case name is matched by the PropertyChanged handler to rebuild float_end from
            ' an edited increase.
            PropertyHasChanged("floatincrease")
        End Set
    End Property
    Private _FloatIncrease As Decimal
#End Region

#Region "Validation"
    Public Function IsValid() As Boolean
        ClearErrors()
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Every property change ends in Calc. Events are suspended around each recalculation because
    ''' Calc sets properties that would fire this handler again.
    ''' </summary>
    Private Sub Inv_Cashup_Till_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        Dim amt As Decimal = Me.total
        Select Case e.PropertyName
            Case "cashtobank"
                Me.SuspendPropertyChangeEvent()
                ' Simplifies to float_end = total - CashToBank. For example, total 1000 with 700
                ' to bank leaves a float of 300.
                Me.float_end = Me.float_start + (Me.total - Me.float_start - Me.CashToBank)
                Me.ResumePropertyChangeEvent()
            Case "floatincrease"
                Me.SuspendPropertyChangeEvent()
                Me.float_end = Me.float_start + Me.FloatIncrease
                Me.ResumePropertyChangeEvent()
        End Select
        Me.SuspendPropertyChangeEvent()
        Me.Calc()
        Me.ResumePropertyChangeEvent()
        ' A changed cash denomination count makes amount_cash the sum of counted cash and counted
        ' float, then totals are recalculated again.
        If e.PropertyName.StartsWith("cash_") And e.PropertyName.EndsWith("qty") Then
            Me.SuspendPropertyChangeEvent()
            Me.amount_cash = Me.cash_total_counted + Me.float_total_counted
            Me.Calc()
            Me.ResumePropertyChangeEvent()
        End If

        If e.PropertyName.StartsWith("float_") And e.PropertyName.EndsWith("qty") Then
            Me.SuspendPropertyChangeEvent()
            ' A changed float denomination count makes the counted float the closing float, then
            ' recomputes amount_cash the same way.
            Me.float_end = Me.float_total_counted
            Me.amount_cash = Me.cash_total_counted + Me.float_total_counted
            Me.Calc()
            Me.ResumePropertyChangeEvent()
        End If
    End Sub

    ''' <summary>
    ''' Skips rows already in the list, so running it again does not add duplicates.
    ''' </summary>
    Private Sub LoadCountersByTypeInto(ByVal tp As String, ByRef lst As MelreDorBindingList(Of Inv_Cashup_Till_Count))
        For Each c In RowCounters
            If c.type = tp Then
                If Not lst.Contains(c) Then lst.Add(c)
            End If
        Next
    End Sub

    ''' <summary>
    ''' First grows the list to n+1 new rows, then removes from the end until exactly n remain. For
    ''' example, from 0 rows with n=2, three rows are added and the last is deleted. Every row added
    ''' is also added to RowCounters, and every row removed is deleted through it.
    ''' </summary>
    Private Sub EnsureCountersByTypeInto(ByVal n As Integer, ByVal tp As String, ByRef lst As MelreDorBindingList(Of Inv_Cashup_Till_Count))
        While lst.Count <= n
            If lst.Count <= n Then
                Dim c As New Inv_Cashup_Till_Count With {._ddx = _ddx, .type = tp}
                RowCounters.Add(c)
                lst.Add(c)
            End If
        End While

        While lst.Count > n
            If lst.Count > 0 Then
                Dim c = lst.Last
                lst.Remove(c)
                RowCounters.DeleteItem(_ddx, c)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Any change to a counter row, including amounts edited through the typed lists, reruns Calc
    ''' so the header payment amounts follow.
    ''' </summary>
    Private Sub RowCounters_ItemChanged() Handles RowCounters.ItemChanged
        'changed rowcounters: in part sourcedfrom CreditCardCounters etc: sum up to headers
        Calc()
    End Sub
End Class

''' <summary>
''' Counter row type whose setParent lets the detail list attach each row to its owning till
''' cash-up.
''' </summary>
Public Class Inv_Cashup_Till_Count
    Inherits DD.Invoice.Inv_Cashup_Till_Count
    Implements IDetailObject(Of Inv_Cashup_Till)

    Public Sub setParent(ob As Inv_Cashup_Till) Implements IDetailObject(Of Inv_Cashup_Till).setParent
        Me.setCashuptill(ob)
    End Sub
End Class
End Namespace
