' Builds a VAT reconciliation header over general ledger detail and turns its per-VAT-number
' summary into return box totals and a transfer journal. InitCurrent takes a snapshot: it records
' the cut-off (highest audit number and latest creation date of unreconciled VAT lines up to the
' end date), loads the summary rows and subtracts deferred amounts. GoPrevious and GoRange instead
' rebuild Summary from periods that were already reconciled. FillSouthAfricaData maps Summary rows
' into the box fields that the Total properties add up. Process saves the header and stamps
' matching ledger lines with its number, so it needs InitCurrent to have run for the cut-off and
' CurrentCaptureTime; CreateTransfer posts the totals to the VAT accounts.
Imports BackendServiceClient
Imports AppCore
Imports AppCore.Utils
Imports melredor.Common
Imports melredor.Queries


Namespace GL

    Public Class Gl_Vatrekon
        Inherits DD.GL.Gl_Vatrekon

#Region "Queryes"

        ''' <summary>
        ''' One row per VAT number with debits, credits, VAT amount, turnover and related figures;
        ''' InitCurrent, GoPrevious and GoRange each replace the whole list, and FillSouthAfricaData
        ''' reads it.
        ''' </summary>
        Public Summary As MelreDorBindingList(Of gl_vat_summary)

        ''' <summary>
        ''' Adds the two fields filled from the VAToutputAccMore28 and VAToutputAccLess28 codes;
        ''' these are not part of TotalOutput.
        ''' </summary>
        Public ReadOnly Property TotalExceedingRc() As Decimal
            Get
                Return (outputexceeding + outputnotexceeding)
            End Get
        End Property

        ''' <summary>
        ''' Only the VAT-amount fields count, not the fields ending in rc. Example: stdratevat 150,
        ''' outputadjvat 10, outputother 5, stdratecapvat 0 gives 165.
        ''' </summary>
        Public ReadOnly Property TotalOutput() As Decimal
            Get
                Return stdratevat + outputadjvat + outputother + stdratecapvat
            End Get
        End Property

        ''' <summary>
        ''' Input fields are stored positive because FillSouthAfricaData negates sumvatamount for
        ''' them, so a row with -80 on the input code adds 80 here.
        ''' </summary>
        Public ReadOnly Property TotalInput() As Decimal
            Get
                Return baddebt + inputgoods + inputadj + inputcap + inputother
            End Get
        End Property

        ''' <summary>
        ''' Output less input, e.g. 165 - 80 = 85; a negative result means input VAT exceeds output
        ''' VAT.
        ''' </summary>
        Public ReadOnly Property Payable() As Decimal
            Get
                Return TotalOutput - TotalInput
            End Get
        End Property

        ''' <summary>
        ''' Example: Payable 85, credit 20, penalty 5, interest 2 gives 85 - 20 + 5 + 2 = 72.
        ''' </summary>
        Public ReadOnly Property NetAmount() As Decimal
            Get
                Return Payable - credit + penalty + interest
            End Get
        End Property
        ''' <summary>
        ''' Stays Nothing until InitCurrent sets it; Process throws while it is Nothing and uses it
        ''' to leave out ledger lines edited after the snapshot.
        ''' </summary>
        Public Property CurrentCaptureTime As Date = Nothing

        ''' <summary>
        ''' Stores the period and branch on the header, takes the cut-off snapshot and loads
        ''' Summary; a branchno of Nothing means all branches.
        ''' </summary>
        Public Sub InitCurrent(ddx As MelreDorContext, fromdate As Date, todate As Date, branchno As Integer?)
            Me.fromdate = fromdate
            Me.todate = todate
            Me.branchno = branchno

            ' Taken before the queries run, so any ledger line edited after this moment fails
            ' Process's EDITDATE filter and is not stamped.
            CurrentCaptureTime = Date.Now

            ddx.BeginSave()
            Dim q2 As melredor.Queries.gl_vat_summary_deferred_qry
            If branchno.HasValue Then
                Dim vals As List(Of Dictionary(Of String, Object))
                ' An aggregate with no GROUP BY returns one row even when nothing matches;
                ' coalesce then yields auditno 0, while max(createdate) stays null.
                vals = ddx.getSQLvalues("select coalesce(max(auditno),0) as m_auditno,max(createdate) as m_createdate from gldetail " & _
                                        "where gldate <= @gldate AND VATREKONNO is null AND vatno is not null AND branchno=@branchno", New With {.gldate = todate, .branchno = branchno.Value})
                If vals.Count > 0 Then
                    Dim row As Dictionary(Of String, Object) = vals.First
                    Me.lastauditno = row("m_auditno")
                    ' Null when no lines matched; Process then falls back to filtering by
                    ' lastauditno instead of creation date.
                    Me.last_createdate = row("m_createdate")
                End If

                Dim sumBranchList = New MelreDorBindingList(Of gl_vat_summary)
                ' Rows of the per-branch query are copied into gl_vat_summary objects with
                ' TransferFrom, so Summary holds the same element type as in the all-branch case.
                Dim q As New gl_vat_summary_perbranch_qry(ddx, Me.todate, branchno.Value)
                q.Run()

                For Each row In q.List
                    Dim sum_perbranch As New gl_vat_summary
                    ddx.TransferFrom(sum_perbranch, row, ddx)
                    sumBranchList.Add(sum_perbranch)
                Next row
                Me.Summary = sumBranchList
            Else
                Dim vals As List(Of Dictionary(Of String, Object))
                vals = ddx.getSQLvalues("select coalesce(max(auditno),0) as m_auditno,max(createdate) as m_createdate from gldetail " & _
                                        "where gldate <= @gldate AND VATREKONNO is null AND vatno is not null", New With {.gldate = todate})
                If vals.Count > 0 Then
                    Dim row As Dictionary(Of String, Object) = vals.First
                    Me.lastauditno = row("m_auditno")
                    Me.last_createdate = row("m_createdate")
                End If

                Dim q As New gl_vat_summary_qry(ddx, Me.todate)
                q.Run()
                Me.Summary = q.List
            End If


            ' With a branch, only that branch's deferred totals are subtracted.
            q2 = New melredor.Queries.gl_vat_summary_deferred_qry(ddx, Me.todate, branchno)
            q2.Run()
            ' Deferred rows are matched to summary rows by vatno and subtracted field by field,
            ' e.g. summary debits 1000 less deferred debits 200 leaves 800; a deferred vatno with
            ' no summary row changes nothing, and a row reduced to zero stays in the list.
            For Each defrow In q2.List
                For Each row In Me.Summary
                    If defrow.vatno = row.vatno Then
                        row.debits = row.debits - defrow.debits
                        row.credits = row.credits - defrow.credits
                        row.dms = row.dms - defrow.dms

                        row.sumvatamount = row.sumvatamount - defrow.sumvatamount
                        row.consideration = row.consideration - defrow.consideration
                        row.turnover = row.turnover - defrow.turnover

                        row.vatcalced = row.vatcalced - defrow.vatcalced
                        row.vatdiff = row.vatdiff - defrow.vatdiff
                    End If
                Next
            Next

            ddx.EndSave()

        End Sub

        ''' <summary>
        ''' Passes this header's own vatrekonno as both ends of the range, so Summary shows just the
        ''' lines already stamped with this reconciliation.
        ''' </summary>
        Public Sub GoPrevious(ByVal ddx As MelreDorContext)
            GoRange(ddx, Me.vatrekonno, Me.vatrekonno)
        End Sub

        ''' <summary>
        ''' Each query row is copied field by field into a new gl_vat_summary, including vatrekonno,
        ''' and the new list replaces Summary.
        ''' </summary>
        Public Sub GoRange(ByVal ddx As MelreDorContext, ByVal FromPeriod As Integer, ByVal ToPeriod As Integer)
            Dim q As New gl_vat_summary_period_qry(ddx, FromPeriod, ToPeriod)
            q.Run()

            Dim periodSumList = New MelreDorBindingList(Of gl_vat_summary)

            For Each row In q.List
                Dim sumPeriod As New melredor.Queries.gl_vat_summary
                sumPeriod.credits = row.credits
                sumPeriod.debits = row.debits
                sumPeriod.dms = row.dms
                sumPeriod.sumvatamount = row.sumvatamount
                sumPeriod.vatno = row.vatno
                sumPeriod.vatrekonno = row.vatrekonno
                sumPeriod.description = row.description

                sumPeriod.turnover = row.turnover
                sumPeriod.vatcalced = row.vatcalced
                sumPeriod.vatdiff = row.vatdiff
                sumPeriod.vatrateperc = row.vatrateperc
                sumPeriod.consideration = row.consideration
                sumPeriod.tax_system_description = row.tax_system_description
                sumPeriod.vat_type = row.vat_type
                periodSumList.Add(sumPeriod)
            Next row
            Me.Summary = periodSumList

        End Sub

        ''' <summary>
        ''' Saves the header, then in the same save scope stamps its number on the unreconciled VAT
        ''' ledger lines inside the snapshot taken by InitCurrent; any exception rolls the scope
        ''' back and is rethrown.
        ''' </summary>
        Public Sub Process(ddx As MelreDorContext)
            Me.editdate = Now
            Try
                ddx.BeginSave()
                ddx.Save(Me)

                ' The check runs after Save, so a header saved with a zero number, or an init that
                ' found no unreconciled VAT entries (coalesce gives auditno 0, which the key
                ' setter stores as Nothing), throws and the Catch rolls the save back.
                If Me.vatrekonno = 0 OrElse Not Me.lastauditno.HasValue Then
                    Throw New Exception("Vatrekonno=0orlastauditno=0")
                End If
                If CurrentCaptureTime = Nothing Then
                    Throw New Exception("CurrentCaptureTime Not Valid!")
                End If
                ' There are four update variants (one branch or all branches, and creation-date or
                ' audit-number cut-off). Each keeps gldate <= todate, skips audit numbers listed
                ' in GL_VAT_DEFERRED to match the deferred subtraction in InitCurrent, and
                ' requires EDITDATE <= CurrentCaptureTime.
                If Me.branchno.HasValue Then
                    If last_createdate.HasValue Then
                        ddx.runSQL("UPDATE Gldetail SET vatrekonno = @vatrekonno " &
                       "WHERE vatrekonno is null AND vatno is not null" &
                       " AND createdate <= @createdate AND gldate <= @todate" &
                       " AND branchno=@branchno" &
                       " AND auditno NOT IN (select GL_VAT_DEFERRED.auditno from GL_VAT_DEFERRED)" &
                       " AND EDITDATE <= @CurrentCaptureTime",
                       New With {.vatrekonno = vatrekonno, .createdate = Me.last_createdate, .todate = todate, .branchno = Me.branchno.Value, .CurrentCaptureTime = CurrentCaptureTime})
                    Else
                        ' Used when no creation date was found; the audit-number cut-off then
                        ' bounds the lines instead.
                        ddx.runSQL("UPDATE Gldetail SET vatrekonno = @vatrekonno WHERE vatrekonno is null AND vatno is not null AND Auditno <= @Auditno AND gldate <= @todate AND branchno=@branchno AND auditno NOT IN (select GL_VAT_DEFERRED.auditno from GL_VAT_DEFERRED) AND EDITDATE <= @CurrentCaptureTime",
                       New With {.vatrekonno = vatrekonno, .Auditno = Me.lastauditno, .todate = todate, .branchno = Me.branchno.Value, .CurrentCaptureTime = CurrentCaptureTime})
                    End If
                Else
                    If last_createdate.HasValue Then
                        ddx.runSQL("UPDATE Gldetail SET vatrekonno = @vatrekonno " &
                       "WHERE vatrekonno is null AND vatno is not null" &
                       " AND createdate <= @createdate AND gldate <= @todate" &
                       " AND auditno NOT IN (select GL_VAT_DEFERRED.auditno from GL_VAT_DEFERRED)" &
                       " AND EDITDATE <= @CurrentCaptureTime",
                       New With {.vatrekonno = vatrekonno, .createdate = Me.last_createdate, .todate = todate, .CurrentCaptureTime = CurrentCaptureTime})
                    Else
                        ddx.runSQL("UPDATE Gldetail SET vatrekonno = @vatrekonno " &
                       "WHERE vatrekonno is null AND vatno is not null" &
                       " AND Auditno <= @Auditno" &
                       " AND gldate <= @todate" &
                       " AND auditno NOT IN (select GL_VAT_DEFERRED.auditno from GL_VAT_DEFERRED)" &
                       " AND EDITDATE <= @CurrentCaptureTime",
                       New With {.vatrekonno = vatrekonno, .Auditno = Me.lastauditno, .todate = todate, .CurrentCaptureTime = CurrentCaptureTime})
                    End If
                End If

                ' Reached only when the save and the update both succeed.
                ddx.EndSave()

            Catch ex As Exception
                ' The bare Throw rethrows the same exception with its original stack after the
                ' rollback.
                ddx.RollbackTransaction()
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Builds and saves an adjustment journal that moves the input and output VAT totals
        ''' against the VAT control account; each nonzero total adds a pair of lines with equal and
        ''' opposite amounts.
        ''' </summary>
        Public Function CreateTransfer(ByVal ddx As MelreDorContext) As Gl_Adjustmentjournal

            Dim j As New Gl_Adjustmentjournal
            j.Init(ddx)

            ' A header covering all branches has no branchno, so the context's default branch is
            ' used.
            j.branchno = coalesce(Of Integer)(Me.branchno, ddx.DefaultBranchNo)
            Dim dt As Date = Date.Today
            j.description = String.Format("VAT Recon #{0} {1:dd/MM/yyyy}", Me.vatrekonno, dt)
            Dim ref = "transfer"

            ' Example: TotalInput 80 gives an input credit of 80 and a control debit of 80;
            ' TotalInput -30 gives an input debit of 30 and a control credit of 30, since control
            ' copies input's credit and debit crosswise.
            If Me.TotalInput <> 0 Then
                Dim input As Gl_Adjustmentjournal_Detail = j.addLine
                input.glaccno = ddx.Config.GL_VAT_Input
                input.gldate = dt
                If Me.TotalInput > 0 Then
                    input.credit = Me.TotalInput
                Else
                    input.debit = Math.Abs(Me.TotalInput)
                End If
                input.reference = ref
                input.description = j.description

                Dim control As Gl_Adjustmentjournal_Detail = j.addLine
                control.glaccno = ddx.Config.GL_VAT_Control
                control.gldate = dt
                control.debit = input.credit
                control.credit = input.debit
                control.reference = ref
                control.description = j.description
            End If


            'Output VAT
            If Me.TotalOutput <> 0 Then
                ' The output account is debited with TotalOutput and control is credited with the
                ' same amount, e.g. 165 and 165.
                Dim output As Gl_Adjustmentjournal_Detail = j.addLine
                output.glaccno = ddx.Config.GL_VAT_Output
                output.debit = Me.TotalOutput
                output.gldate = dt
                output.reference = ref
                output.description = j.description

                Dim control As Gl_Adjustmentjournal_Detail = j.addLine
                control.glaccno = ddx.Config.GL_VAT_Control
                control.gldate = dt
                control.credit = output.debit
                control.reference = ref
                control.description = j.description
            End If

            ' The header is saved first and its detail lines after it.
            ddx.Save(j)
            j.Detail.Save(ddx)
            Return j
        End Function

        ''' <summary>
        ''' Hold the vatdiff of the standard output row and of the input row; the last matching row
        ''' wins, and FillSouthAfricaData leaves them unchanged when there is no such row.
        ''' </summary>
        Public Property VATDiffOutput As Decimal
        Public Property VATDiffInput As Decimal
        ''' <summary>
        ''' Does nothing unless the current tax system is South Africa and Summary is loaded. It
        ''' zeroes every box field, then adds each summary row into one box chosen by its VAT
        ''' number, taking the first match in the ElseIf order.
        ''' </summary>
        Public Sub FillSouthAfricaData(ddx As MelreDorContext)
            If C_Tax_System.Current(ddx).IsSouthAfrica Then
                If Summary Is Nothing Then Exit Sub

                ' A tax code that is not configured maps to -1, so it matches only a row whose
                ' vatno is -1.
                Dim getVatNo = Function(tax As C_Vattable) If(tax IsNot Nothing, tax.vatno, -1)

                ' The reset is needed because the loop accumulates with +=; without it a second
                ' call would double every box.
                With Me
                    'Standard Rate reflected Output Tax (S)
                    .stdraterc = 0
                    .stdratevat = 0
                    'Capital Goods by registration reflected at STD (S)
                    .stdratecaprc = 0
                    .stdratecapvat = 0
                    'Deemed Output Tax other than 1 to 3 (Other Output)
                    .outputother = 0
                    'Output Tax on Adjustments
                    .outputadj = 0
                    .outputadjvat = 0
                    .outputexceeding = 0
                    .outputnotexceeding = 0
                    'Output at zero rate
                    .zerorate = 0
                    'Zero rated output of exported goods (goods to be exported to other countries)
                    .zerorateexportedgoods = 0
                    'Exempted output
                    .exempt = 0
                    'Bad debt recovery
                    .baddebt = 0
                    .inputgoods = 0
                    'Input Tax on Adjustments
                    .inputadj = 0
                    .inputcap = 0
                    .inputother = 0
                End With

                For Each row In Summary
                    If row.vatno = getVatNo(C_Vattable.VAToutputStandard(ddx)) Then
                        With Me
                            ' Example: credits 1000, debits 0, sumvatamount 150 gives stdraterc
                            ' 1150 and stdratevat 150.
                            .stdraterc += (row.credits - row.debits) + row.sumvatamount
                            .stdratevat += row.sumvatamount
                            VATDiffOutput = row.vatdiff
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VAToutputCapitalServices(ddx)) Then
                        With Me
                            .stdratecaprc += (row.credits - row.debits) + row.sumvatamount
                            .stdratecapvat += row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VAToutputDeemed(ddx)) Then
                        With Me
                            .outputother += row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VAToutputAdj(ddx)) Then
                        With Me
                            .outputadj += (row.credits - row.debits) + row.sumvatamount
                            .outputadjvat += row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VAToutputOther(ddx)) Then
                        With Me
                            .outputother += row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VAToutputAccMore28(ddx)) Then
                        With Me
                            .outputexceeding += row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VAToutputAccLess28(ddx)) Then
                        With Me
                            .outputnotexceeding += row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VATzero(ddx)) Then
                        With Me
                            .zerorate += (row.credits - row.debits) + row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VATzeroExportedGoods(ddx)) Then
                        With Me
                            .zerorateexportedgoods += (row.credits - row.debits) + row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VATexempt(ddx)) Then
                        With Me
                            .exempt += (row.credits - row.debits) + row.sumvatamount
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VATbaddebt(ddx)) Then
                        With Me
                            ' Input-side boxes negate sumvatamount, e.g. -40 becomes 40, so
                            ' TotalInput adds positive figures.
                            .baddebt += row.sumvatamount * -1
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VATinput(ddx)) Then
                        With Me
                            .inputgoods += row.sumvatamount * -1
                            VATDiffInput = row.vatdiff
                        End With

                    ElseIf C_Vattable.VATinputAdj(ddx) IsNot Nothing AndAlso row.vatno = getVatNo(C_Vattable.VATinputAdj(ddx)) Then
                        With Me
                            .inputadj += row.sumvatamount * -1
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VATinputCapital(ddx)) Then
                        With Me
                            .inputcap += row.sumvatamount * -1
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VATinputNotional2ndHandGoods(ddx)) Then
                        With Me
                            .inputother += row.sumvatamount * -1
                        End With

                    ElseIf row.vatno = getVatNo(C_Vattable.VATimportNamibie(ddx)) Then
                        ' Rows on the import and not-applicable codes are skipped and feed no box.
                        Continue For

                    ElseIf row.vatno = getVatNo(C_Vattable.VATnotapplicable(ddx)) Then
                        Continue For

                    Else
                        ' Any other code is loaded by its vatno for each such row; identification
                        ' "I" goes to inputother with its sign flipped, and every other
                        ' identification goes to outputother unchanged.
                        Dim tax = ddx.Load(Of C_Vattable)(row.vatno)
                        If tax.identification = "I" Then
                            With Me
                                .inputother += row.sumvatamount * -1
                            End With
                        Else
                            With Me
                                .outputother += row.sumvatamount
                            End With
                        End If
                    End If
                Next
            End If

        End Sub

#End Region

    End Class
End Namespace
