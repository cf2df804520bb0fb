' Extends the generated payslip record with four line collections (earnings, deductions, fringe
' benefits and company contributions). The constructor creates them, Init starts them empty,
' AfterLoad loads them and AfterSave saves them, all through the _ddx context. Adding, removing or
' editing an earning or deduction line triggers Calc, which stores net pay and cost to company.
' CalcTax runs only for employees with no country or the "ZA" country; it adds any missing PAYE,
' UIF and SDL lines and then runs the routine for the tax year of todate, which fills those lines'
' amounts. isValid checks the loaded lines, the date range and net pay.
Imports melredor.DD.Employee
Imports melredor.Common
Imports AppCore

Namespace Employee
''' <summary>
''' Implementing IDetailObject lets a payment run attach itself through setParent.
''' </summary>
Public Class Emp_Payslip
    Inherits DD.Employee.Emp_Payslip
    Implements IDetailObject(Of Emp_Payment_Run)

    ''' <summary>
    ''' One row of an annual tax table. An annual amount in the row is taxed as BaseAmount plus
    ''' Percentage percent of the part above LowerThreshold. Each year routine lists the rows in
    ''' ascending order and takes the first row whose UpperThreshold is above the annual figure, so
    ''' LowerThreshold is used only in the arithmetic.
    ''' </summary>
    Private Class TaxTableEntry
        Property LowerThreshold As Decimal
        Property UpperThreshold As Decimal
        Property BaseAmount As Decimal
        Property Percentage As Decimal

        ''' <summary>
        ''' Arguments come in the order lower bound, upper bound, base amount, percentage, and every
        ''' table row below follows that order.
        ''' </summary>
        Public Sub New(lt As Decimal, th As Decimal, ba As Decimal, pc As Decimal)
            LowerThreshold = lt
            UpperThreshold = th
            BaseAmount = ba
            Percentage = pc
        End Sub

    End Class

    ''' <summary>
    ''' Each collection gets this payslip as its owner, so all four lists exist before Init or a
    ''' load. The WithEvents fields wire the Earnings and Deductions events to the handlers at the
    ''' end of the class.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Earnings = New propEmp_Payslip_Earnings(Me)
        Deductions = New propEmp_Payslip_Deductions(Me)
        FringeBenefits = New propEmp_Payslip_Fringebenefit(Me)
        CompanyContributions = New propEmp_Payslip_Companycontrib(Me)
    End Sub

    ''' <summary>
    ''' Only Earnings and Deductions events are handled, so editing a fringe benefit or company
    ''' contribution line does not rerun Calc on its own.
    ''' </summary>
    Public WithEvents Earnings As propEmp_Payslip_Earnings
    Public WithEvents Deductions As propEmp_Payslip_Deductions
    Public WithEvents FringeBenefits As propEmp_Payslip_Fringebenefit
    Public WithEvents CompanyContributions As propEmp_Payslip_Companycontrib
    ''' <summary>
    ''' Set only by LoadLeavePast12Month and Nothing until that method runs.
    ''' </summary>
    Public Property LeavePast12Month As MelreDorBindingList(Of Emp_Leave)
    ''' <summary>
    ''' Also set by LoadLeavePast12Month, from a separate query that has no date window.
    ''' </summary>
    Public Property LeaveLeft As Decimal
    ''' <summary>
    ''' Flags for the user interface, both off by default.
    ''' </summary>
    Public Property UI_Emailable As Boolean = False
    Public Property UI_Selected As Boolean = False

    ''' <summary>
    ''' Prepares a new payslip. It stores the context that AfterLoad, AfterSave,
    ''' CreateMissingEntries and the year routines read, then starts each collection as a new empty
    ''' master set. On a new record, call it before CalcTax, because CreateMissingEntries reads
    ''' configuration through _ddx.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Earnings.NewMaster()
        Deductions.NewMaster()
        FringeBenefits.NewMaster()
        CompanyContributions.NewMaster()
    End Sub

    ''' <summary>
    ''' Runs after the header row loads and loads the four line sets in a fixed order, passing the
    ''' same False flag to each Load.
    ''' </summary>
    Private Sub Emp_Payslip_AfterLoad() Handles Me.AfterLoad
        Earnings.Load(_ddx, False)
        Deductions.Load(_ddx, False)
        FringeBenefits.Load(_ddx, False)
        CompanyContributions.Load(_ddx, False)
    End Sub

    ''' <summary>
    ''' Lines are saved after the header, in the order earnings, deductions, fringe benefits,
    ''' contributions. Nothing catches errors here, so an exception in one collection leaves the
    ''' later collections unsaved.
    ''' </summary>
    Private Sub Emp_Payslip_AfterSave() Handles Me.AfterSave
        Earnings.Save(_ddx)
        Deductions.Save(_ddx)
        FringeBenefits.Save(_ddx)
        CompanyContributions.Save(_ddx)
    End Sub

    ''' <summary>
    ''' Fills the leave list for this employee. With a todate of 31 March 2024 the filter covers
    ''' leave starting between 31 March 2023 and 31 March 2024. With no todate, no date filter is
    ''' added and every leave row of the employee is returned.
    ''' </summary>
    Public Sub LoadLeavePast12Month(ddx As MelreDorContext)
        Dim qry As New MelreDorQuery(Of Emp_Leave)(ddx)

        qry.AddWhere("empno", employeeno)

        If Me.todate IsNot Nothing Then
            qry.AddWhereBetweenDates("leavefrom", Me.todate.Value.AddMonths(-12), Me.todate.Value)
        End If

        qry.Run()
        Me.LeavePast12Month = qry.List

        ' The balance ignores the twelve-month window. It sums leavetaken with its sign flipped
        ' over all the employee's rows, so rows of 10 and -15 give 5. Rows where leavetaken is
        ' null are skipped, and when no rows match the result becomes 0.
        Me.LeaveLeft = ddx.getSQLvalueDecimal("select sum(leavetaken * -1) as leaveleft from EMP_LEAVE where empno = @empno and leavetaken is not null", New With {.empno = Me.employeeno}).GetValueOrDefault(0)

    End Sub

    ''' <summary>
    ''' Clears earlier errors and then stops at the first failure, so at most one problem is
    ''' reported per call. A line collection is checked only if it is loaded. Line errors are
    ''' recorded under an empty column name because they belong to no header column.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()

        If Me.Earnings.IsLoaded Then
            For Each e In Me.Earnings
                If Not e.isValid Then
                    SetColumnError("", e.Error)
                    Return False
                End If
            Next
        End If

        If Me.Deductions.IsLoaded Then
            For Each d In Me.Deductions
                If Not d.isValid Then
                    SetColumnError("", d.Error)
                    Return False
                End If
            Next
        End If

        If Me.FringeBenefits.IsLoaded Then
            For Each f In Me.FringeBenefits
                If Not f.IsValid Then
                    SetColumnError("", f.Error)
                    Return False
                End If
            Next
        End If

        If Me.CompanyContributions.IsLoaded Then
            For Each c In Me.CompanyContributions
                If Not c.IsValid Then
                    SetColumnError("", c.Error)
                    Return False
                End If
            Next
        End If

        ' Both dates are checked before the tax year comparison, because that comparison reads
        ' .Value on each date.
        If Not Me.fromdate.HasValue Then
            SetColumnError("fromdate", "From Date required")
            Return False
        End If

        If Not Me.todate.HasValue Then
            SetColumnError("todate", "To Date required")
            Return False
        End If

        ' Both ends must lie in one tax year. A range from 15 February 2024 to 15 March 2024 gives
        ' tax years 2024 and 2025 and fails, and the message is set on both date columns.
        If Emp_Payslip.TaxYearFromDate(Me.fromdate.Value) <> Emp_Payslip.TaxYearFromDate(Me.todate.Value) Then
            SetColumnError("fromdate", "From/To in different tax years")
            SetColumnError("todate", "From/To in different tax years")
            Return False
        End If

        ' netpay holds whatever Calc last stored. isValid does not run Calc, so totals are only as
        ' current as the last line event or explicit Calc call.
        If Me.netpay < 0 Then
            SetColumnError("netpay", "netpay negative")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' In this class it is written only by Calc.
    ''' </summary>
    Public Property CostToCompany As Decimal

    ''' <summary>
    ''' Loads the employee and then the branch on demand. It returns Nothing when either the
    ''' employee number or the employee's branch number is missing.
    ''' </summary>
    Public ReadOnly Property EmployeeBranchName As String
        Get
            If Me.employeeno Is Nothing Then
                Return Nothing
            End If

            loadEmployee(False, False)

            If Me.Employee.branchno Is Nothing Then
                Return Nothing
            End If

            Me.Employee.loadBranch(False, False)

            Return Me.Employee.Branch.branch_name

        End Get
    End Property

    ''' <summary>
    ''' Net pay is earnings less deductions. Cost to company is earnings plus fringe benefits plus
    ''' company contributions, and deductions play no part in it. Earnings 10000, deductions 1500,
    ''' fringe benefits 500 and a contribution of 100 give net pay 8500 and cost 10600.
    ''' </summary>
    Public Sub Calc()
        Dim netpay As Decimal = 0
        Dim ctc As Decimal = 0

        For Each e In Me.Earnings
            netpay += e.amount
            ctc += e.amount
        Next

        For Each d In Me.Deductions
            netpay -= d.amount
        Next

        ' The local netpay has the same name as the property, so Me. is needed to store it.
        Me.netpay = netpay

        For Each f In Me.FringeBenefits
            ctc += f.amount
        Next
        For Each c In Me.CompanyContributions
            ctc += c.amount
        Next

        Me.CostToCompany = ctc
    End Sub


    ''' <summary>
    ''' A tax year runs from March to February and is named by the calendar year it ends in. 3 March
    ''' 2024 gives 2025, and 28 February 2024 gives 2024.
    ''' </summary>
    Public Shared Function TaxYearFromDate(dt As Date) As Integer
        If dt.Month >= 3 Then
            Return dt.Year + 1
        End If

        Return dt.Year
    End Function

    ''' <summary>
    ''' Makes sure the standard lines that the year routines look up by tag exist. Existence is
    ''' tested by tax code number, and lines created here get the tags "paye", "uif", "uif-employer"
    ''' and "sdl-employer" that the routines search for. Each new line is linked to this payslip
    ''' through setPayslip.
    ''' </summary>
    Private Sub CreateMissingEntries()
        Dim paye As Emp_Payslip_Deductions = DeductionByCodeNo(Emp_Taxincomecodes.PAYE(_ddx).taxincomecodeno)
        If paye Is Nothing Then
            paye = Me.Deductions.AddNew
            paye.description = "PAYE"
            paye.taxcodeno = Emp_Taxincomecodes.PAYE(_ddx).taxincomecodeno
            paye.tag = "paye"
            ' The PAYE line posts to the account number in config key gl.acc.paye.
            paye.glaccno = _ddx.Config.getConfigInt("gl.acc.paye")
            paye.setPayslip(Me)
        End If

        ' The employer UIF contribution is created only inside this branch, so it is added only
        ' when the employee UIF deduction was missing as well.
        Dim uif As Emp_Payslip_Deductions = DeductionByCodeNo(Emp_Taxincomecodes.UIF(_ddx).taxincomecodeno)
        If uif Is Nothing Then
            uif = Me.Deductions.AddNew
            uif.description = "UIF - Employee Contribution"
            uif.taxcodeno = Emp_Taxincomecodes.UIF(_ddx).taxincomecodeno
            uif.tag = "uif"
            uif.glaccno = _ddx.Config.getConfigInt("gl.acc.uif")
            uif.setPayslip(Me)

            Dim uif_employer As Emp_Payslip_Companycontrib = CompanyContribByCodeNo(Emp_Taxincomecodes.UIF(_ddx).taxincomecodeno)
            If uif_employer Is Nothing Then
                uif_employer = Me.CompanyContributions.AddNew
                uif_employer.description = "UIF - Employer Contribution"
                uif_employer.taxcodeno = Emp_Taxincomecodes.UIF(_ddx).taxincomecodeno
                uif_employer.tag = "uif-employer"
                ' A zero value for the employer UIF expense account falls back to the salary
                ' account. The payment side always uses the UIF account.
                If _ddx.Config.getConfigInt("gl.acc.uif.companycontrib") = 0 Then
                    uif_employer.glaccno = _ddx.Config.getConfigInt("gl.acc.salary")
                Else
                    uif_employer.glaccno = _ddx.Config.getConfigInt("gl.acc.uif.companycontrib")
                End If
                uif_employer.payment_glaccno = _ddx.Config.getConfigInt("gl.acc.uif")
                uif_employer.setPayslip(Me)
            End If
        End If

        ' SDL lines are on by default. With employee.payslip.sdl.enabled set to false, no SDL line
        ' is added, and the 2020 and later routines leave any existing one unchanged.
        If _ddx.Config.getConfigBool("employee.payslip.sdl.enabled", True) Then
            Dim taxcode = Emp_Taxincomecodes.SDL_Employer(_ddx).taxincomecodeno
            Dim sdl_employer As Emp_Payslip_Companycontrib = CompanyContribByCodeNo(taxcode)
            If sdl_employer Is Nothing Then
                sdl_employer = Me.CompanyContributions.AddNew
                sdl_employer.description = "Employer SDL contribution"
                sdl_employer.taxcodeno = taxcode
                sdl_employer.tag = "sdl-employer"
                ' Follows the same fallback as the UIF employer line. A zero expense account uses
                ' gl.acc.salary, and the payment account comes from its own key.
                If _ddx.Config.getConfigInt("gl.acc.sdl.employer.expense") = 0 Then
                    sdl_employer.glaccno = _ddx.Config.getConfigInt("gl.acc.salary")
                Else
                    sdl_employer.glaccno = _ddx.Config.getConfigInt("gl.acc.sdl.employer.expense")
                End If
                sdl_employer.payment_glaccno = _ddx.Config.getConfigInt("gl.acc.sdl.employer.payment")
                sdl_employer.setPayslip(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calls CalcZATax only when the employee has no country or has the country found by ISO code
    ''' "ZA". For any other country it changes no line or amount.
    ''' </summary>
    Public Sub CalcTax()
        Dim c As C_Country = C_Country.findByIsoCode2(_ddx, "ZA")
        If Me.Employee.countryno IsNot Nothing Then
            If Me.Employee.countryno.Value <> c.countryno Then Return
        End If

        CalcZATax()

    End Sub

    ''' <summary>
    ''' CreateMissingEntries runs first, so every routine can find its lines by tag. The year tests
    ''' are separate, but only one can match. If todate falls in a tax year outside 2015 to 2025,
    ''' missing lines are still added but no amount changes. todate has to be set, because its value
    ''' is converted to Date for TaxYearFromDate.
    ''' </summary>
    Private Sub CalcZATax()
        CreateMissingEntries()

        If TaxYearFromDate(Me.todate) = 2015 Then
            CalcTax2015()
        End If

        If TaxYearFromDate(Me.todate) = 2016 Then
            CalcTax2016()
        End If

        If TaxYearFromDate(Me.todate) = 2017 Then
            CalcTax2017()
        End If

        If TaxYearFromDate(Me.todate) = 2018 Then
            CalcTax2018()
        End If

        If TaxYearFromDate(Me.todate) = 2019 Then
            CalcTax2019()
        End If

        If TaxYearFromDate(Me.todate) = 2020 Then
            CalcTax2020()
        End If

        If TaxYearFromDate(Me.todate) = 2021 Then
            CalcTax2021()
        End If

        If TaxYearFromDate(Me.todate) = 2022 Then
            CalcTax2022()
        End If

        If TaxYearFromDate(Me.todate) = 2023 Then
            CalcTax2023()
        End If

        If TaxYearFromDate(Me.todate) = 2024 Then
            CalcTax2024()
        End If

        If TaxYearFromDate(Me.todate) = 2025 Then
            CalcTax2025()
        End If


    End Sub

    ''' <summary>
    ''' This is the shape every year routine follows. It sums earnings, sets UIF at 1 percent of
    ''' capped earnings, subtracts a capped pension amount and other deductions from taxable income,
    ''' and notes a flat medical credit. It then annualises, takes tax from the bracket table,
    ''' subtracts the rebate, divides by the period count, subtracts the credit, rounds, floors at
    ''' zero and zeroes income at or below the threshold. Deductions and fringe benefits are not
    ''' part of basicIncome.
    ''' </summary>
    Private Sub CalcTax2015()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            ' Earnings of 20000 are capped at 14872, so the employee and employer lines both get
            ' 148.72. Earnings of 9000 give 90.00.
            Dim base As Decimal = Math.Min(14872, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount

        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                ' The deductible pension is the smaller of the line amount and the larger of
                ' 1750/12 (about 145.83) and 7.5 percent of earnings. With earnings of 20000 and a
                ' pension line of 2000, the cap is 1500, so taxable income drops by 1500.
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(1750 / 12, 0.075 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                ' Any medical aid line sets a fixed credit of 257 a month, whatever its amount and
                ' however many such lines exist. The medical line itself is not subtracted from
                ' taxable income.
                medical = 257
            Else
                ' PAYE and UIF lines do not reduce taxable income. Every other deduction reduces
                ' it by its full amount.
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    totalIncome -= d.amount
                End If
            End If
        Next

        ' Multiplying by 12 treats the payslip as one month, whatever its dates are.
        Dim annual As Decimal = totalIncome * 12

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 174550, 0, 18))
        lst.Add(New TaxTableEntry(174550, 272700, 31419, 25))
        lst.Add(New TaxTableEntry(272700, 377450, 55957, 30))
        lst.Add(New TaxTableEntry(377450, 528000, 87382, 35))
        lst.Add(New TaxTableEntry(528000, 673100, 140074, 38))
        lst.Add(New TaxTableEntry(673100, 9999999, 195212, 40))

        Dim taxChargeable As Decimal
        ' For an annual figure of 200000, the second row gives 31419 + (200000 − 174550) × 25 /
        ' 100 = 37781.50.
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        ' Continuing the example, 37781.50 − 12726 = 25055.50. That is 2087.958... per month, and
        ' 1830.958... after the 257 credit, before Utils.Trunc to two places.
        Dim rebate As Decimal = 12726

        taxChargeable = taxChargeable - rebate
        payeAmount = taxChargeable / 12
        payeAmount = payeAmount - medical
        payeAmount = Utils.Trunc(payeAmount, 2)

        If payeAmount < 0 Then payeAmount = 0
        ' At exactly 70700 the first row gives 12726, which equals the rebate, so income at or
        ' below this figure ends at zero either way.
        If annual <= 70700 Then
            payeAmount = 0
        End If

        ' Only the deduction tagged "paye" receives the result. Without it, the computed tax is
        ' discarded.
        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount

    End Sub

    ''' <summary>
    ''' Same steps as CalcTax2015, with its own table and a medical credit of 270. Here 73650 × 18
    ''' percent equals the rebate of 13257, so mintax is the point where the first row and the
    ''' rebate cancel.
    ''' </summary>
    Private Sub CalcTax2016()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(14872, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(1750 / 12, 0.075 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 270
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    totalIncome -= d.amount
                End If
            End If
        Next

        Dim annual As Decimal = totalIncome * 12

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 181900, 0, 18))
        lst.Add(New TaxTableEntry(181900, 284100, 32742, 26))
        lst.Add(New TaxTableEntry(284100, 393200, 59314, 31))
        lst.Add(New TaxTableEntry(393200, 550100, 93135, 36))
        lst.Add(New TaxTableEntry(550100, 701300, 149619, 39))
        lst.Add(New TaxTableEntry(701300, 9999999, 208587, 41))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        ' Rebate and threshold are named locals here. The same pairing of mintax × 18 percent =
        ' rebate holds in each later year.
        Dim rebate As Decimal = 13257
        Dim mintax As Decimal = 73650

        taxChargeable = taxChargeable - rebate
        payeAmount = taxChargeable / 12
        payeAmount = payeAmount - medical
        payeAmount = Utils.Trunc(payeAmount, 2)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount

    End Sub


    ''' <summary>
    ''' The pension cap is now the larger of 350000/12 (about 29166.67) and 27.5 percent of
    ''' earnings, and no more than the line amount. With earnings of 20000 and a pension line of
    ''' 6000, the full 6000 is subtracted. The medical credit is 303, and 75750 × 18 percent gives
    ''' the rebate 13635.
    ''' </summary>
    Private Sub CalcTax2018()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(14872, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / 12, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 303
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    totalIncome -= d.amount
                End If
            End If
        Next

        Dim annual As Decimal = totalIncome * 12

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 189880, 0, 18))
        lst.Add(New TaxTableEntry(189880, 296540, 34178, 26))
        lst.Add(New TaxTableEntry(296540, 410460, 61910, 31))
        lst.Add(New TaxTableEntry(410460, 555600, 97225, 36))
        lst.Add(New TaxTableEntry(555600, 708310, 149475, 39))
        lst.Add(New TaxTableEntry(708310, 1500000, 209032, 41))
        ' With Decimal.MaxValue as the upper bound, annual amounts above 1500000 still match a row
        ' and are taxed at 45 percent above that point.
        lst.Add(New TaxTableEntry(1500000, Decimal.MaxValue, 533625, 45))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        Dim rebate As Decimal = 13635
        Dim mintax As Decimal = 75750

        taxChargeable = taxChargeable - rebate
        payeAmount = taxChargeable / 12
        payeAmount = payeAmount - medical
        payeAmount = Utils.Trunc(payeAmount, 2)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount

    End Sub

    ''' <summary>
    ''' Uses the same 27.5 percent pension cap as CalcTax2018, with a six-row table ending at
    ''' 9999999, a medical credit of 286, and a rebate of 13500 (75000 × 18 percent).
    ''' </summary>
    Private Sub CalcTax2017()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(14872, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / 12, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 286
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    totalIncome -= d.amount
                End If
            End If
        Next

        Dim annual As Decimal = totalIncome * 12

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 188000, 0, 18))
        lst.Add(New TaxTableEntry(188000, 293600, 33840, 26))
        lst.Add(New TaxTableEntry(293600, 406400, 61296, 31))
        lst.Add(New TaxTableEntry(406400, 550100, 96264, 36))
        lst.Add(New TaxTableEntry(550100, 701300, 147996, 39))
        lst.Add(New TaxTableEntry(701300, 9999999, 206964, 41))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        Dim rebate As Decimal = 13500
        Dim mintax As Decimal = 75000

        taxChargeable = taxChargeable - rebate
        payeAmount = taxChargeable / 12
        payeAmount = payeAmount - medical
        payeAmount = Utils.Trunc(payeAmount, 2)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount

    End Sub

    ''' <summary>
    ''' Same as CalcTax2018 with the 2019 table, a medical credit of 310, and a rebate of 14067
    ''' (78150 × 18 percent).
    ''' </summary>
    Private Sub CalcTax2019()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(14872, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / 12, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 310
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    totalIncome -= d.amount
                End If
            End If
        Next

        Dim annual As Decimal = totalIncome * 12

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 195850, 0, 18))
        lst.Add(New TaxTableEntry(195850, 305850, 35253, 26))
        lst.Add(New TaxTableEntry(305850, 423300, 63853, 31))
        lst.Add(New TaxTableEntry(423300, 555600, 100263, 36))
        lst.Add(New TaxTableEntry(555600, 708310, 147891, 39))
        lst.Add(New TaxTableEntry(708310, 1500000, 207448, 41))
        lst.Add(New TaxTableEntry(1500000, Decimal.MaxValue, 532041, 45))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        Dim rebate As Decimal = 14067
        Dim mintax As Decimal = 78150

        taxChargeable = taxChargeable - rebate
        payeAmount = taxChargeable / 12
        payeAmount = payeAmount - medical
        payeAmount = Utils.Trunc(payeAmount, 2)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount
    End Sub


    ''' <summary>
    ''' Uses the 2019 table and medical credit, with a rebate of 14220 (79000 × 18 percent). It is
    ''' the first routine that also sets the employer SDL amount.
    ''' </summary>
    Private Sub CalcTax2020()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(14872, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / 12, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 310
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    totalIncome -= d.amount
                End If
            End If
        Next

        ' SDL is 1 percent of taxable income after the pension and other deductions, not of gross
        ' earnings. Taxable income of 18000 gives 180. It is computed before annualising, so it
        ' stays per period.
        If _ddx.Config.getConfigBool("employee.payslip.sdl.enabled", True) Then
            Dim sdl_employer = CompanyContribByTag("sdl-employer")
            If sdl_employer IsNot Nothing Then sdl_employer.amount = totalIncome * 1 / 100
        End If

        Dim annual As Decimal = totalIncome * 12

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 195850, 0, 18))
        lst.Add(New TaxTableEntry(195850, 305850, 35253, 26))
        lst.Add(New TaxTableEntry(305850, 423300, 63853, 31))
        lst.Add(New TaxTableEntry(423300, 555600, 100263, 36))
        lst.Add(New TaxTableEntry(555600, 708310, 147891, 39))
        lst.Add(New TaxTableEntry(708310, 1500000, 207448, 41))
        lst.Add(New TaxTableEntry(1500000, Decimal.MaxValue, 532041, 45))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        Dim rebate As Decimal = 14220
        Dim mintax As Decimal = 79000

        taxChargeable = taxChargeable - rebate
        payeAmount = taxChargeable / 12
        payeAmount = payeAmount - medical
        payeAmount = Utils.Trunc(payeAmount, 2)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount
    End Sub

    ''' <summary>
    ''' Same as CalcTax2020 with the 2021 table, a medical credit of 319, and a rebate of 14958
    ''' (83100 × 18 percent).
    ''' </summary>
    Private Sub CalcTax2021()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(14872, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / 12, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 319
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    totalIncome -= d.amount
                End If
            End If
        Next

        If _ddx.Config.getConfigBool("employee.payslip.sdl.enabled", True) Then
            Dim sdl_employer = CompanyContribByTag("sdl-employer")
            If sdl_employer IsNot Nothing Then sdl_employer.amount = totalIncome * 1 / 100
        End If

        Dim annual As Decimal = totalIncome * 12

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 205900, 0, 18))
        lst.Add(New TaxTableEntry(205900, 321600, 37062, 26))
        lst.Add(New TaxTableEntry(321600, 445100, 67144, 31))
        lst.Add(New TaxTableEntry(445100, 584200, 105429, 36))
        lst.Add(New TaxTableEntry(584200, 744800, 155505, 39))
        lst.Add(New TaxTableEntry(744800, 1577300, 218139, 41))
        lst.Add(New TaxTableEntry(1577300, Decimal.MaxValue, 559464, 45))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        Dim rebate As Decimal = 14958
        Dim mintax As Decimal = 83100

        taxChargeable = taxChargeable - rebate
        payeAmount = taxChargeable / 12
        payeAmount = payeAmount - medical
        payeAmount = Utils.Trunc(payeAmount, 2)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount
    End Sub

    ''' <summary>
    ''' Adds four changes: a later UIF cap keyed on fromdate, other deductions that count only at
    ''' their tax code's percentage, age-based extra rebates and thresholds, and rounding half away
    ''' from zero instead of Utils.Trunc.
    ''' </summary>
    Private Sub CalcTax2022()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(14872, basicIncome)
            ' 1 June 2021 UIF has been increased from a ceiling of R14 872 to a ceiling of R17 712 
            If fromdate >= New Date(2021, 6, 1) Then
                base = Math.Min(17712, basicIncome)
            End If
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / 12, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 332
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    If d.taxcodeno IsNot Nothing Then
                        totalIncome -= (d.amount * (d.Taxcode.taxpercentage / 100))
                    End If
                End If
            End If
        Next

        If _ddx.Config.getConfigBool("employee.payslip.sdl.enabled", True) Then
            Dim sdl_employer = CompanyContribByTag("sdl-employer")
            If sdl_employer IsNot Nothing Then sdl_employer.amount = totalIncome * 1 / 100
        End If

        Dim annual As Decimal = totalIncome * 12

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 216200, 0, 18))
        lst.Add(New TaxTableEntry(216200, 337800, 38916, 26))
        lst.Add(New TaxTableEntry(337800, 467500, 70532, 31))
        lst.Add(New TaxTableEntry(467500, 613600, 110739, 36))
        lst.Add(New TaxTableEntry(613600, 782200, 163335, 39))
        lst.Add(New TaxTableEntry(782200, 1656600, 229089, 41))
        lst.Add(New TaxTableEntry(1656600, Decimal.MaxValue, 587593, 45))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        ' Age is a difference of tax years, not of exact birthdays. Someone born 10 March 1957
        ' falls in tax year 1958 and counts as 64 for 2022, while 10 February 1957 gives 1957 and
        ' age 65. Without a birthdate, the default of 18 gets only the primary rebate.
        Dim age As Integer = 18
        If Me.Employee.birthdate IsNot Nothing Then
            age = 2022 - Emp_Payslip.TaxYearFromDate(Me.Employee.birthdate.Value)
        End If

        Dim rebatePrimary As Decimal = 15714
        Dim rebateSecondary As Decimal = 8613
        Dim rebateTertiary As Decimal = 2871
        Dim mintax As Decimal = 87300

        taxChargeable = taxChargeable - rebatePrimary
        ' The tests are not exclusive. At 75 or over both apply, so all three rebates are taken
        ' and the second test's mintax replaces the first's.
        If age >= 65 Then
            taxChargeable = taxChargeable - rebateSecondary
            mintax = 135150
        End If

        If age >= 75 Then
            taxChargeable = taxChargeable - rebateTertiary
            mintax = 151100
        End If

        payeAmount = taxChargeable / 12
        payeAmount = payeAmount - medical
        ' Rounding half away from zero turns 1234.565 into 1234.57, where truncation would give
        ' 1234.56.
        payeAmount = Math.Round(payeAmount, 2, MidpointRounding.AwayFromZero)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount

    End Sub

    ''' <summary>
    ''' Same rules as CalcTax2022, plus support for pay periods other than a month: UIF cap, pension
    ''' cap, annualising, tax and medical credit are all scaled by a period count.
    ''' </summary>
    Private Sub CalcTax2023()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        ' months is the number of pay periods in a year. A range from the first day of a month to
        ' the last day of a month keeps 12, whatever the span. A 7-day or 5-day range uses 52. Any
        ' other range uses 365 divided by its day count, so 1 to 14 June gives about 26.07.
        Dim months As Decimal = 12
        If Me.fromdate IsNot Nothing AndAlso Me.todate IsNot Nothing Then
            If Me.fromdate.Value = Utils.DateFirstDayOfMonth(Me.fromdate.Value) AndAlso Me.todate.Value = Utils.DateLastDayOfMonth(Me.todate.Value) Then

            Else
                Dim paidDays = (Me.todate.Value - Me.fromdate.Value).Days + 1
                If paidDays = 7 Or paidDays = 5 Then
                    months = 52
                Else
                    months = 365 / paidDays
                End If
            End If
        End If


        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            ' The yearly cap of 212544 is spread over the periods. That is 17712 at 12 periods and
            ' about 4087.38 at 52.
            Dim base As Decimal = Math.Min(212544 / months, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                ' The fixed cap is divided by months, and the percentage side applies to the period's earnings.
                ' With months = 12 and earnings of 30000 the cap is max(29166.67, 8250) = 29166.67.
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / months, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 347
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    If d.taxcodeno IsNot Nothing Then
                        totalIncome -= (d.amount * (d.Taxcode.taxpercentage / 100))
                    End If
                End If
            End If
        Next

        If _ddx.Config.getConfigBool("employee.payslip.sdl.enabled", True) Then
            Dim sdl_employer = CompanyContribByTag("sdl-employer")
            If sdl_employer IsNot Nothing Then sdl_employer.amount = totalIncome * 1 / 100
        End If

        ' Weekly taxable income of 5000 at 52 periods annualises to 260000.
        Dim annual As Decimal = totalIncome * months

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 226000, 0, 18))
        lst.Add(New TaxTableEntry(226000, 353100, 40680, 26))
        lst.Add(New TaxTableEntry(353100, 488700, 73726, 31))
        lst.Add(New TaxTableEntry(488700, 641400, 115762, 36))
        lst.Add(New TaxTableEntry(641400, 817600, 170734, 39))
        lst.Add(New TaxTableEntry(817600, 1731600, 239452, 41))
        lst.Add(New TaxTableEntry(1731600, Decimal.MaxValue, 614192, 45))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        Dim age As Integer = 18
        If Me.Employee.birthdate IsNot Nothing Then
            ' The age rule is the same as in CalcTax2022, measured against 2023.
            age = 2023 - Emp_Payslip.TaxYearFromDate(Me.Employee.birthdate.Value)
        End If

        Dim rebatePrimary As Decimal = 16425
        Dim rebateSecondary As Decimal = 9000
        Dim rebateTertiary As Decimal = 2997
        Dim mintax As Decimal = 91250

        taxChargeable = taxChargeable - rebatePrimary
        If age >= 65 Then
            taxChargeable = taxChargeable - rebateSecondary
            mintax = 141250
        End If

        If age >= 75 Then
            taxChargeable = taxChargeable - rebateTertiary
            mintax = 157900
        End If

        ' Tax and the monthly medical credit are both spread over the period count. For a weekly
        ' slip, 347 becomes 347 × 12 / 52, about 80.08.
        payeAmount = taxChargeable / months
        payeAmount = payeAmount - ((medical * 12) / months)
        payeAmount = Math.Round(payeAmount, 2, MidpointRounding.AwayFromZero)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount

    End Sub

    ''' <summary>
    ''' Same steps as CalcTax2023 with the 2024 table, a medical credit of 364 and new rebates.
    ''' 95750 × 18 percent gives 17235, the primary rebate.
    ''' </summary>
    Private Sub CalcTax2024()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim months As Decimal = 12
        If Me.fromdate IsNot Nothing AndAlso Me.todate IsNot Nothing Then
            If Me.fromdate.Value = Utils.DateFirstDayOfMonth(Me.fromdate.Value) AndAlso Me.todate.Value = Utils.DateLastDayOfMonth(Me.todate.Value) Then

            Else
                Dim paidDays = (Me.todate.Value - Me.fromdate.Value).Days + 1
                If paidDays = 7 Or paidDays = 5 Then
                    months = 52
                Else
                    months = 365 / paidDays
                End If
            End If
        End If


        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(212544 / months, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / months, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 364
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    If d.taxcodeno IsNot Nothing Then
                        totalIncome -= (d.amount * (d.Taxcode.taxpercentage / 100))
                    End If
                End If
            End If
        Next

        If _ddx.Config.getConfigBool("employee.payslip.sdl.enabled", True) Then
            Dim sdl_employer = CompanyContribByTag("sdl-employer")
            If sdl_employer IsNot Nothing Then sdl_employer.amount = totalIncome * 1 / 100
        End If

        Dim annual As Decimal = totalIncome * months

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 237100, 0, 18))
        lst.Add(New TaxTableEntry(237100, 370500, 42678, 26))
        lst.Add(New TaxTableEntry(370500, 512800, 77362, 31))
        lst.Add(New TaxTableEntry(512800, 673000, 121475, 36))
        lst.Add(New TaxTableEntry(673000, 857900, 179147, 39))
        lst.Add(New TaxTableEntry(857900, 1817000, 251258, 41))
        lst.Add(New TaxTableEntry(1817000, Decimal.MaxValue, 644489, 45))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                ' Monthly earnings of 25000 with no deductions annualise to 300000. The second row
                ' gives 42678 + 62900 × 26 / 100 = 59032. Less 17235 that is 41797, and divided by
                ' 12 it is 3483.08.
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        Dim age As Integer = 18
        If Me.Employee.birthdate IsNot Nothing Then
            ' An employee whose birthdate falls in tax year 1959 is 65 here and gets the secondary
            ' rebate and the 148217 threshold.
            age = 2024 - Emp_Payslip.TaxYearFromDate(Me.Employee.birthdate.Value)
        End If

        Dim rebatePrimary As Decimal = 17235
        Dim rebateSecondary As Decimal = 9444
        Dim rebateTertiary As Decimal = 3145
        Dim mintax As Decimal = 95750

        taxChargeable -= rebatePrimary
        If age >= 65 Then
            taxChargeable -= rebateSecondary
            mintax = 148217
        End If

        If age >= 75 Then
            taxChargeable -= rebateTertiary
            mintax = 165689
        End If

        payeAmount = taxChargeable / months
        payeAmount = payeAmount - ((medical * 12) / months)
        payeAmount = Math.Round(payeAmount, 2, MidpointRounding.AwayFromZero)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount
    End Sub

    ''' <summary>
    ''' Uses the same table, rebates, thresholds and medical credit as CalcTax2024. Only the year
    ''' used for the age calculation differs.
    ''' </summary>
    Private Sub CalcTax2025()
        Dim payeAmount As Decimal

        Dim basicIncome As Decimal = 0
        For Each e In Me.Earnings
            basicIncome += e.amount
        Next

        Dim totalIncome As Decimal = basicIncome

        Dim months As Decimal = 12
        If Me.fromdate IsNot Nothing AndAlso Me.todate IsNot Nothing Then
            If Me.fromdate.Value = Utils.DateFirstDayOfMonth(Me.fromdate.Value) AndAlso Me.todate.Value = Utils.DateLastDayOfMonth(Me.todate.Value) Then

            Else
                Dim paidDays = (Me.todate.Value - Me.fromdate.Value).Days + 1
                If paidDays = 7 Or paidDays = 5 Then
                    months = 52
                Else
                    months = 365 / paidDays
                End If
            End If
        End If

        Dim uif = DeductionByTag("uif")
        If uif IsNot Nothing Then
            Dim base As Decimal = Math.Min(212544 / months, basicIncome)
            uif.amount = Math.Round(base * 1 / 100, 2)
            Dim uif_employer = CompanyContribByTag("uif-employer")
            If uif_employer IsNot Nothing Then uif_employer.amount = uif.amount
        End If

        Dim medical As Decimal = 0

        For Each d In Me.Deductions
            If d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.PensionCode(_ddx).taxincomecodeno Then
                Dim monthlimit As Decimal = Math.Min(d.amount, Math.Max(350000 / months, 0.275 * basicIncome))
                totalIncome -= monthlimit
            ElseIf d.taxcodeno IsNot Nothing AndAlso d.taxcodeno = Emp_Taxincomecodes.MedicalAidCode(_ddx).taxincomecodeno Then
                medical = 364
            Else
                If d.tag = "paye" Or d.tag = "uif" Then
                Else
                    'Garnishes etc
                    If d.taxcodeno IsNot Nothing Then
                        totalIncome -= (d.amount * (d.Taxcode.taxpercentage / 100))
                    End If
                End If
            End If
        Next

        If _ddx.Config.getConfigBool("employee.payslip.sdl.enabled", True) Then
            Dim sdl_employer = CompanyContribByTag("sdl-employer")
            ' As in earlier years, SDL is taken per period from the reduced taxable income, before
            ' scaling by months.
            If sdl_employer IsNot Nothing Then sdl_employer.amount = totalIncome * 1 / 100
        End If

        Dim annual As Decimal = totalIncome * months

        Dim lst As New List(Of TaxTableEntry)
        lst.Add(New TaxTableEntry(0, 237100, 0, 18))
        lst.Add(New TaxTableEntry(237100, 370500, 42678, 26))
        lst.Add(New TaxTableEntry(370500, 512800, 77362, 31))
        lst.Add(New TaxTableEntry(512800, 673000, 121475, 36))
        lst.Add(New TaxTableEntry(673000, 857900, 179147, 39))
        lst.Add(New TaxTableEntry(857900, 1817000, 251258, 41))
        lst.Add(New TaxTableEntry(1817000, Decimal.MaxValue, 644489, 45))

        Dim taxChargeable As Decimal
        For Each t In lst
            If annual < t.UpperThreshold Then
                taxChargeable = t.BaseAmount + (((annual - t.LowerThreshold) * t.Percentage) / 100)
                Exit For
            End If
        Next

        Dim age As Integer = 18
        If Me.Employee.birthdate IsNot Nothing Then
            age = 2025 - Emp_Payslip.TaxYearFromDate(Me.Employee.birthdate.Value)
        End If

        Dim rebatePrimary As Decimal = 17235
        Dim rebateSecondary As Decimal = 9444
        Dim rebateTertiary As Decimal = 3145

        Dim mintax As Decimal = 95750

        taxChargeable = taxChargeable - rebatePrimary
        If age >= 65 Then
            taxChargeable = taxChargeable - rebateSecondary
            mintax = 148217
        End If

        If age >= 75 Then
            taxChargeable = taxChargeable - rebateTertiary
            mintax = 165689
        End If

        payeAmount = taxChargeable / months
        payeAmount = payeAmount - ((medical * 12) / months)
        payeAmount = Math.Round(payeAmount, 2, MidpointRounding.AwayFromZero)

        If payeAmount < 0 Then payeAmount = 0
        If annual <= mintax Then
            payeAmount = 0
        End If

        Dim paye = DeductionByTag("paye")
        If paye IsNot Nothing Then paye.amount = payeAmount
    End Sub

    ''' <summary>
    ''' Returns the first line in list order whose tag matches, or Nothing. The year routines depend
    ''' on this to find the lines CreateMissingEntries tagged.
    ''' </summary>
    Public Function DeductionByTag(tag As String) As Emp_Payslip_Deductions
        For Each d In Me.Deductions
            If d.tag = tag Then
                Return d
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Works like DeductionByTag, searching the company contributions instead.
    ''' </summary>
    Public Function CompanyContribByTag(tag As String) As Emp_Payslip_Companycontrib
        For Each d In Me.CompanyContributions
            If d.tag = tag Then
                Return d
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' A line with no tax code never matches. Comparing a Nothing number gives Nothing, which the
    ''' If treats as false.
    ''' </summary>
    Public Function DeductionByCodeNo(code As Integer) As Emp_Payslip_Deductions
        For Each d In Me.Deductions
            If d.taxcodeno = code Then
                Return d
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Works like DeductionByCodeNo, searching the company contributions instead.
    ''' </summary>
    Public Function CompanyContribByCodeNo(code As Integer) As Emp_Payslip_Companycontrib
        For Each d In Me.CompanyContributions
            If d.taxcodeno = code Then
                Return d
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Recomputes totals when an earning or deduction line is added or removed. Any exception from
    ''' Calc is caught and ignored, leaving the earlier totals in place.
    ''' </summary>
    Private Sub Deductions_ItemAddedOrRemoved() Handles Deductions.ItemAddedOrRemoved, Earnings.ItemAddedOrRemoved
        Try
            Calc()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike the add or remove handler, this one also calls __Changed after Calc. If Calc throws,
    ''' __Changed is skipped and the exception is ignored.
    ''' </summary>
    Private Sub Deductions_ItemChanged() Handles Deductions.ItemChanged, Earnings.ItemChanged
        Try
            Calc()
            __Changed()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Links this payslip to its payment run through setPaymentrun.
    ''' </summary>
    Public Sub setParent(ob As Emp_Payment_Run) Implements IDetailObject(Of Emp_Payment_Run).setParent
        setPaymentrun(ob)
    End Sub
End Class
End Namespace
