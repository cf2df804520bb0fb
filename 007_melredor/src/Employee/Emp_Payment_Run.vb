' Holds a salary payment run, used in this order: Init, Generate, Process, and Reverse after
' Process. Init sets defaults for the current month. Generate builds one payslip per active
' employee from their standing earnings, deductions, fringe benefits and company contributions.
' Process saves everything, posts the payslips to a new GL adjustment journal, links it through
' ajno and sets processed. Reverse undoes that. Until processed is set, date edits on the run are
' pushed into every payslip. A maintenance task realigns payslip dates with their processed run.
Imports melredor.Employee
Imports bc = BackendServiceClient
Namespace Employee
Public Class Emp_Payment_Run
    Inherits [melredor].DD.Employee.Emp_Payment_Run

    ''' <summary>
    ''' PaySlips is created here so the list exists before Init, Generate or the PropertyChanged
    ''' handler use it.
    ''' </summary>
    Public Sub New()
        Me.PaySlips = New melredor.Employee.propEmp_Payslip(Me)
    End Sub

    Public WithEvents PaySlips As propEmp_Payslip

    ''' <summary>
    ''' Sets _ddx first because the bank account default is read from its Config. The period spans
    ''' the whole month containing today, from its first day to its last.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx

        Me.fromdate = AppCore.Utils.DateFirstDayOfMonth(Date.Today)
        Me.todate = AppCore.Utils.DateLastDayOfMonth(Date.Today)
        Me.payglaccno = Me._ddx.Config.GL_Bank
        Me.paydate = Date.Today

        PaySlips.NewMaster()
    End Sub

    Private Sub Emp_Payment_Run_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Once a run is processed its payslips keep their dates, so date edits are no longer
        ' copied into them.
        If Me.processed Then Return 'not allowed

        If e.PropertyName = "fromdate" Or e.PropertyName = "todate" Then

            For Each it In Me.PaySlips
                it.fromdate = Me.fromdate
                it.todate = Me.todate
            Next
        End If

    End Sub

    ''' <summary>
    ''' Existing payslips are deleted first, so running Generate twice gives one payslip per
    ''' employee rather than duplicates. New payslips are only added to PaySlips here; Process
    ''' writes them through PaySlips.Save.
    ''' </summary>
    Sub Generate(ddx As MelreDorContext)
        Me.PaySlips.DeleteAll(ddx)
        For Each emp In Employees.ActiveEmployees(ddx)
            emp.NormalEarnings.Load(Nothing, False)
            emp.NormalDeductions.Load(Nothing, False)
            emp.NormalFringebenefits.Load(Nothing, False)
            emp.NormalCompanyContributions.Load(Nothing, False)
            ' An employee with no earnings and no deductions gets no payslip, even when fringe
            ' benefits or company contributions are loaded for them.
            If emp.NormalEarnings.Count = 0 And emp.NormalDeductions.Count = 0 Then Continue For

            Dim ps As New Emp_Payslip
            ps.Init(ddx)
            ps.setEmployee(emp)
            ps.netpay = 0
            ps.fromdate = Me.fromdate
            ps.todate = Me.todate

            For Each pe In emp.NormalEarnings
                Dim ppe = ps.Earnings.AddNew
                ppe.description = pe.description
                ppe.amount = pe.amount
                ppe.taxcodeno = pe.taxcodeno
                ppe.glaccno = pe.glaccno
                ppe.setPayslip(ps)
            Next

            For Each pe In emp.NormalDeductions
                Dim ppe = ps.Deductions.AddNew
                ppe.description = pe.description
                ppe.amount = pe.amount
                ppe.taxcodeno = pe.taxcodeno
                ppe.glaccno = pe.glaccno
                ppe.setPayslip(ps)
            Next

            For Each pe In emp.NormalFringebenefits
                Dim ppe = ps.FringeBenefits.AddNew
                ppe.description = pe.description
                ppe.amount = pe.amount
                ppe.taxcodeno = pe.taxcodeno
                ppe.glaccno = pe.glaccno
                ppe.payment_glaccno = pe.payment_glaccno
                ppe.setPayslip(ps)
            Next

            For Each pe In emp.NormalCompanyContributions
                Dim ppe = ps.CompanyContributions.AddNew
                ppe.description = pe.description
                ppe.amount = pe.amount
                ppe.taxcodeno = pe.taxcodeno
                ppe.glaccno = pe.glaccno
                ppe.payment_glaccno = pe.payment_glaccno
                ppe.setPayslip(ps)
            Next

            ps.CalcTax()
            Me.PaySlips.Add(ps)
        Next
    End Sub

    ''' <summary>
    ''' Checks stop at the first failure, except the tax-year case, which flags both date columns.
    ''' Payslips are checked only when the list is loaded. A failing slip's error is reported on the
    ''' row with " - " and the employee code appended.
    ''' </summary>
    Function isValid() As Boolean
        ClearErrors()

        If Not Me.paydate.HasValue Then
            SetColumnError("paydate", "Payment Date Required")
            Return False
        End If

        If Not Me.fromdate.HasValue Then
            SetColumnError("fromdate", "From Date required")
            Return False
        End If

        If Not Me.todate.HasValue Then
            SetColumnError("todate", "To Date required")
            Return False
        End If

        If Emp_Payslip.TaxYearFromDate(Me.fromdate.Value) <> Emp_Payslip.TaxYearFromDate(Me.todate.Value) Then
            SetColumnError("fromdate", "From/To in different tax years")
            SetColumnError("todate", "From/To in different tax years")
            Return False
        End If

        If Me.PaySlips.IsLoaded Then
            For Each ps In Me.PaySlips
                If Not ps.isValid Then
                    SetColumnError("", String.Format("{0} - {1}", ps.Error, ps.Employee.empcode))
                    Return False
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Scans PaySlips in order and returns the first slip with that employee number, or Nothing if
    ''' none matches.
    ''' </summary>
    Public Overloads Function PayslipForEmpno(empno As Integer) As Emp_Payslip
        For Each it In Me.PaySlips
            If it.employeeno = empno Then
                Return it
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs in one save unit. The journal is reversed only if it was completed. ajno is cleared and
    ''' the run saved before the journal is deleted, so the run no longer points at it. On failure
    ''' the transaction is rolled back, ajno is restored, processed is set back to True and the
    ''' exception is rethrown.
    ''' </summary>
    Public Sub Reverse(ddx As MelreDorContext)
        Dim jno = Me.ajno
        Try
            ddx.BeginSave(False, False, Nothing, Nothing)
            If Me.ajno.HasValue Then
                Me.loadAj(False, False)
                Dim Aj = Me.Aj
                If Aj.completed Then
                    Aj.Reverse(ddx)
                End If
                Me.ajno = Nothing
                ddx.Save(Me)
                ddx.Delete(Aj)
            End If

            Me.processed = False

            ddx.Save(Me)
            ddx.EndSave(False)

        Catch ex As Exception
            ddx.RollbackTransaction()
            Me.ajno = jno
            Me.processed = True
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Posts only when isValid passes, a salary payment account is chosen and the gl.acc.salary
    ''' config value is nonzero. The run and its payslips are saved before the Try block, so a
    ''' failure in those saves leaves ajno and processed untouched.
    ''' </summary>
    Public Sub Process(ddx As MelreDorContext)
        If Not Me.isValid Then Throw New InvalidBizException(Me.Error)
        If Not Me.payglaccno.HasValue Then Throw New InvalidBizException("Please select salary payment GL Account")

        Dim cAccSalary = ddx.Config.getConfigInt("gl.acc.salary")
        If cAccSalary = 0 Then
            Throw New GLAccountDefaultNotSet("Default Salary Account Not Set")
        End If


        ddx.Save(Me)
        Me.PaySlips.Save(ddx)

        Dim Aj = New melredor.GL.Gl_Adjustmentjournal
        Aj.Init(ddx)
        Aj.description = String.Format("Salaries {0:dd/MM/yyyy}", Me.paydate)

        Dim uifcode = Emp_Taxincomecodes.UIF(ddx).taxincomecodeno
        Dim novatcode = melredor.Common.C_Vattable.NotApplicable(ddx).vatno

        ' Earnings are debited and deductions credited, with paysum = earnings minus deductions.
        ' Fringe benefits and contributions each post a debit to glaccno and an equal credit to
        ' payment_glaccno, leaving paysum alone. The final line credits paysum to payglaccno,
        ' which balances the slip. For example, earnings of 1000 and 200 with a deduction of 150
        ' give paysum 1050, so debits of 1200 match credits of 150 + 1050.
        For Each ps In Me.PaySlips
            Dim paysum As Decimal = 0
            Dim person = String.Format("Salary {0}", ps.Employee.empcode)
            Dim reference = String.Format("Salary Pay Run #{0}", Me.paymentrunno)

            'add earnings
            For Each pe In ps.Earnings
                ' Zero amounts produce no journal line and add nothing to paysum.
                If pe.amount = 0 Then Continue For
                Dim adjline = Aj.addLine
                adjline.Init(ddx)
                adjline.gldate = Me.paydate
                adjline.glaccno = pe.glaccno
                adjline.vattypeno = novatcode
                adjline.debit = AppCore.Utils.SmartRound(pe.amount, 2)
                adjline.description = String.Format("{0}:{1}", person, pe.description)
                adjline.reference = reference
                adjline.branchno = ps.Employee.branchno

                ' Adding the rounded debit rather than the raw amount keeps the payment line equal
                ' to what was actually posted.
                paysum += adjline.debit
            Next

            'add deductions
            For Each pe In ps.Deductions
                If pe.amount = 0 Then Continue For
                Dim adjline = Aj.addLine
                adjline.Init(ddx)
                adjline.gldate = Me.paydate
                adjline.glaccno = pe.glaccno
                adjline.vattypeno = novatcode
                adjline.credit = AppCore.Utils.SmartRound(pe.amount, 2)
                adjline.description = String.Format("{0}:{1}", person, pe.description)
                adjline.reference = reference
                adjline.branchno = ps.Employee.branchno

                paysum -= adjline.credit
            Next

            'add fringes
            For Each pe In ps.FringeBenefits
                If pe.amount = 0 Then Continue For
                Dim adjline = Aj.addLine
                adjline.Init(ddx)
                adjline.gldate = Me.paydate
                adjline.glaccno = pe.glaccno
                adjline.vattypeno = novatcode
                adjline.debit = AppCore.Utils.SmartRound(pe.amount, 2)
                adjline.description = String.Format("{0}:{1}", person, pe.description)
                adjline.reference = reference
                adjline.branchno = ps.Employee.branchno

                adjline = Aj.addLine
                adjline.Init(ddx)
                adjline.gldate = Me.paydate
                adjline.glaccno = pe.payment_glaccno
                adjline.vattypeno = novatcode
                adjline.credit = AppCore.Utils.SmartRound(pe.amount, 2)
                adjline.description = String.Format("{0}:{1}", person, pe.description)
                adjline.reference = reference
                adjline.branchno = ps.Employee.branchno
            Next

            'add company contribs
            For Each pe In ps.CompanyContributions
                If pe.amount = 0 Then Continue For
                Dim adjline = Aj.addLine
                adjline.Init(ddx)
                adjline.gldate = Me.paydate
                adjline.glaccno = pe.glaccno
                adjline.vattypeno = novatcode
                adjline.debit = AppCore.Utils.SmartRound(pe.amount, 2)
                adjline.description = String.Format("{0}:{1}", person, pe.description)
                adjline.reference = reference
                adjline.branchno = ps.Employee.branchno

                adjline = Aj.addLine
                adjline.Init(ddx)
                adjline.gldate = Me.paydate
                adjline.glaccno = pe.payment_glaccno
                adjline.vattypeno = novatcode
                adjline.credit = AppCore.Utils.SmartRound(pe.amount, 2)
                adjline.description = String.Format("{0}:{1}", person, pe.description)
                adjline.reference = reference
                adjline.branchno = ps.Employee.branchno

            Next

            ' This payment line is added for every payslip, even when paysum is zero. If
            ' deductions exceed earnings, the credit is negative.
            Dim paylineadj = Aj.addLine
            paylineadj.Init(ddx)
            paylineadj.gldate = Me.paydate
            paylineadj.glaccno = Me.payglaccno
            paylineadj.vattypeno = novatcode
            paylineadj.credit = AppCore.Utils.SmartRound(paysum, 2)
            paylineadj.description = String.Format("{0}:Payment", person)
            paylineadj.reference = reference
            paylineadj.branchno = ps.Employee.branchno


        Next

        ' The journal header is saved before its lines, then the journal is processed, linked back
        ' through setAj, and the run is saved as processed. On failure the transaction is rolled
        ' back, the journal link and processed flag are cleared in memory, and the exception is
        ' rethrown.
        Try

            ddx.Save(Aj)
            Aj.Detail.Save(ddx)

            Aj.Process(ddx)
            Me.setAj(Aj)
            Me.processed = True

            ddx.Save(Me)

        Catch ex As Exception
            ddx.RollbackTransaction()
            Me.ajno = Nothing
            Me.processed = False
            Throw
        Finally
        End Try

    End Sub

End Class

End Namespace


Namespace Employee
Public Class Emp_Payment_RunMaintenance
    Inherits MaintenanceBase


    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Employee Payment Run"
        End Get
    End Property

    ''' <summary>
    ''' Selects each processed run with at least one payslip whose todate differs from the run's,
    ''' grouped so each run appears once. Each run gets its own save unit, which overwrites both
    ''' dates on all its payslips. A slip with only a wrong fromdate is not selected.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)

        Me.ReportProgress(0, "Fixing Dates")

        Dim ll = ddx.getSQLScalarValuesInteger(<sql><![CDATA[SELECT
    EMP_PAYMENT_RUN.PAYMENTRUNNO
FROM
  EMP_PAYMENT_RUN
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.TODATE <> EMP_PAYSLIP.TODATE AND
  (EMP_PAYMENT_RUN.PROCESSED = 1)
group by EMP_PAYMENT_RUN.PAYMENTRUNNO]]></sql>.Value, Nothing)
        For Each p In ll
            ddx.BeginSave(False, False, Nothing, Nothing)
            Dim paymentRun = ddx.Load(Of Emp_Payment_Run)(p)

            ddx.runSQL("UPDATE EMP_PAYSLIP SET todate = @todate,fromdate = @fromdate WHERE PAYMENTRUNNO=@PAYMENTRUNNO", New With {.PAYMENTRUNNO = p, .todate = paymentRun.todate, .fromdate = paymentRun.fromdate})
            ddx.EndSave(False)
        Next

    End Sub
End Class

End Namespace
