' Holds a time clock entry that turns clock-in and clock-out times into day, night and overtime
' hours and then into pay, driven by its own PropertyChanged events. Setting clock_in or clock_out
' runs CalculateHours, whose writes to the hour fields come back through the handler and run
' CalculatePay with rates taken from the linked employee by day type. Approval stamps the active
' user, and read-only properties give day type and branch details for display. AutoClockOut closes
' open entries at a configured time. Init must run first, since the context it stores feeds the
' config and user lookups.
Namespace Employee
    Public Class Emp_Timeclock
        Inherits DD.Employee.Emp_Timeclock
        ''' <summary>
        ''' Kept in this class rather than in the inherited fields; its setter raises change
        ''' notification for bound controls.
        ''' </summary>
        Private _selected As Boolean
        ''' <summary>
        ''' Stores the context that CalculateHours reads config from and the approved handler reads
        ''' the user number from; is_complete starts False so CalculatePay may run.
        ''' </summary>
        Public Sub Init(ddx As MelreDorContext)
            _ddx = ddx
            Me.is_complete = False
        End Sub

        Public Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                _selected = value
                Me.PropertyHasChanged("Selected")
            End Set
        End Property

        Private Sub Emp_Timeclock_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            ' is_complete needs no recalculation, so the handler stops here.
            If e.PropertyName = "is_complete" Then
                Return
            End If
            ' CalculateHours assigns clock_in and clock_out again; if those setters raise
            ' PropertyChanged, this branch runs again with the seconds already discarded.
            If e.PropertyName = "clock_in" Or e.PropertyName = "clock_out" Then
                CalculateHours()
            End If
            ' CalculateHours writes these fields, so when their setters raise events, pay is
            ' recomputed after each hour change as well as on a holiday flag change.
            If e.PropertyName = "hours_worked" Or e.PropertyName = "nighthours_worked" Or e.PropertyName = "overtime_worked" Or e.PropertyName = "is_publicholiday" Then
                CalculatePay()
            End If
            If e.PropertyName = "approved" Then
                ' Approving records the context's active user; unapproving clears approvedbyno.
                If Me.approved Then
                    Me.approvedbyno = _ddx.ActiveUserNo
                Else
                    Me.approvedbyno = Nothing
                End If
            End If
        End Sub

        ''' <summary>
        ''' Passes both times through datetimeDiscardSeconds, splits the span into day and night
        ''' hours, and when enabled moves hours above 9 into overtime. Example with night hours off
        ''' and overtime on: 07:00 to 18:30 gives 11.5 hours, so overtime is 2.5 and hours_worked 9.
        ''' </summary>
        Sub CalculateHours()
            If Me.clock_in IsNot Nothing Then Me.clock_in = AppCore.Utils.datetimeDiscardSeconds(Me.clock_in.Value)
            If Me.clock_out IsNot Nothing Then Me.clock_out = AppCore.Utils.datetimeDiscardSeconds(Me.clock_out.Value)

            ' Counters reset first, so a missing clock time leaves zero hours, and the overtime
            ' step below then sets overtime to zero.
            Me.hours_worked = 0
            Me.nighthours_worked = 0
            If Me.clock_in IsNot Nothing AndAlso Me.clock_out IsNot Nothing Then
                ' Span rounded with SmartRound to 2 places, e.g. 08:00 to 16:45 gives 8.75; a
                ' clock_out before clock_in gives a negative value.
                Me.hours_worked = AppCore.Utils.SmartRound(CDec(CType(Me.clock_out - Me.clock_in, TimeSpan).TotalHours), 2)
                If _ddx.Config.getConfigBool("employee.timeclock.night_hours_enabled") Then
                    ' Read as an hour of the day, so it must be 0 to 23 or the Date constructor
                    ' throws; the window always lasts 12 hours, e.g. start 18 ends at 06.
                    Dim nightshift As Integer = _ddx.Config.getConfigInt("employee.timeclock.night_hours_start")
                    Dim nightshiftDt As Date = New Date(Me.clock_in.Value.Year, Me.clock_in.Value.Month, Me.clock_in.Value.Day, nightshift, 0, 0)
                    Dim nightshiftEndDt As Date = nightshiftDt.AddHours(12)
                    Dim dtwalker As Date
                    Dim ipHouranyNight As Decimal
                    Dim ipHourNight As Decimal

                    ipHouranyNight = 0
                    ipHourNight = 0
                    dtwalker = Me.clock_in.Value
                    ' Steps one minute at a time, counting minutes whose hour is at or after the
                    ' start hour or before the end hour. Example: start 18, shift 16:00 to 20:00
                    ' counts 120 minutes, giving 2 night hours and leaving 2 day hours.
                    Do While dtwalker < Me.clock_out.Value
                        If dtwalker.Hour >= nightshiftDt.Hour Or dtwalker.Hour < nightshiftEndDt.Hour Then
                            ipHourNight += 1
                        End If
                        dtwalker = dtwalker.AddMinutes(1)
                    Loop
                    ' Minutes become hours, rounded to 2 places, e.g. 50 minutes gives 0.83.
                    ipHouranyNight = Convert.ToDecimal(Convert.ToDouble(ipHourNight) / 60)
                    nighthours_worked = AppCore.Utils.SmartRound(ipHouranyNight, 2)
                    'deduct night hours
                    hours_worked = Me.hours_worked - nighthours_worked
                End If
            End If
            'calculate overtime hours worked
            Dim totalWorkingHours = hours_worked + nighthours_worked
            ' Overtime is everything over 9 total hours, taken from night hours first and then
            ' from day hours. Example: 6 day plus 5 night hours gives 2 overtime, leaving 6 day
            ' and 3 night.
            If _ddx.Config.getConfigBool("employee.timeclock.overtime_hours_enabled") Then
                If totalWorkingHours > 9 Then
                    overtime_worked = totalWorkingHours - 9
                    Dim overtimeNight = Math.Min(overtime_worked, nighthours_worked)
                    Dim overtimeDay = Math.Min(overtime_worked - overtimeNight, hours_worked)
                    nighthours_worked = nighthours_worked - overtimeNight
                    hours_worked = hours_worked - overtimeDay
                Else
                    overtime_worked = 0
                End If
            Else
                overtime_worked = 0
            End If
        End Sub

        Sub CalculatePay()
            ' A completed entry keeps its stored payamount.
            If Me.is_complete Then 'not allowed to change
                Return
            End If
            Dim emp As Employees = Me.Employee
            Dim ipTotal As Decimal = 0
            Dim ipSalCharge As Decimal = 0
            Dim ipSalChargeOvertime As Decimal = 0
            Dim ipSalChargeNight As Decimal = 0
            ' Checked in the order Saturday, Sunday, public holiday, normal, so a public holiday
            ' falling on a weekend is paid at the weekend rates.
            If Me.IsSaturday Then
                ipSalCharge = emp.worksaturday
                ipSalChargeOvertime = emp.oversaturday
                ipSalChargeNight = emp.pay_night_saturday
            ElseIf Me.IsSunday Then
                ipSalCharge = emp.worksunday
                ipSalChargeOvertime = emp.oversunday
                ipSalChargeNight = emp.pay_night_sunday
            ElseIf is_publicholiday Then
                ipSalCharge = emp.workholiday
                ipSalChargeOvertime = emp.overholiday
                ipSalChargeNight = emp.pay_night_holiday
            Else
                ipSalCharge = emp.worknormal
                ipSalChargeOvertime = emp.overnormal
                ipSalChargeNight = emp.pay_night_normal
            End If
            ' Each bucket is paid at its own rate, e.g. 9 normal hours at 50 plus 1 overtime hour
            ' at 75 gives 525.
            ipTotal += Me.hours_worked * ipSalCharge
            ipTotal += Me.overtime_worked * ipSalChargeOvertime
            ipTotal += Me.nighthours_worked * ipSalChargeNight
            Me.payamount = ipTotal
        End Sub

        Public ReadOnly Property TotalHours As Decimal
            Get
                ' After CalculateHours this equals the rounded clocked span, since that method
                ' only moves hours between the three buckets.
                Return Me.hours_worked + Me.nighthours_worked + Me.overtime_worked
            End Get
        End Property

        Public ReadOnly Property DayType As String
            Get
                ' Uses the same precedence as CalculatePay, so it names the rate group that was
                ' applied.
                If Me.IsSaturday Then
                    Return "Saturday"
                ElseIf Me.IsSunday Then
                    Return "Sunday"
                ElseIf Me.is_publicholiday Then
                    Return "Public Holiday"
                Else
                    Return "Regular"
                End If
            End Get
        End Property

        Public ReadOnly Property BranchName As String
            Get
                ' Returns Nothing without an employee or branch, loading the employee on demand.
                If Not Me.employeeno.HasValue Then
                    Return Nothing
                End If
                Me.loadEmployee(False, False)
                If Me.Employee.branchno.HasValue Then
                    Return Me.Employee.Branch.branch_name
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property BranchProvince As String
            Get
                ' Returns Nothing unless employee, branch and province are all set; the branch's
                ' province is loaded on demand.
                If Not Me.employeeno.HasValue Then
                    Return Nothing
                End If
                Me.loadEmployee(False, False)
                If Me.Employee.branchno.HasValue Then
                    If Me.Employee.Branch.provinceno.HasValue Then
                        Me.Employee.Branch.loadProvince(False, False)
                        Return Me.Employee.Branch.Province.province
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property BranchCity As String
            Get
                ' Returns Nothing unless employee, branch and city are all set; the city is loaded
                ' on demand.
                If Not Me.employeeno.HasValue Then
                    Return Nothing
                End If
                Me.loadEmployee(False, False)
                If Me.Employee.branchno.HasValue Then
                    If Me.Employee.Branch.cityno.HasValue Then
                        Me.Employee.Branch.loadCity(False, False)
                        Return Me.Employee.Branch.City.town
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property IsSaturday As Boolean
            Get
                ' Based on clock_in alone, so an entry without one counts as a weekday and a shift
                ' across midnight keeps the day it started on.
                If Me.clock_in IsNot Nothing Then
                    If Me.clock_in.Value.DayOfWeek = DayOfWeek.Saturday Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property IsSunday As Boolean
            Get
                If Me.clock_in IsNot Nothing Then
                    If Me.clock_in.Value.DayOfWeek = DayOfWeek.Sunday Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End Get
        End Property

        Public Property EmpCode As String
        Public Property EmpName As String

        Public Shared Sub AutoClockOut(ddx As MelreDorContext)
            ' Runs only when auto_clockout.enabled is set, and only against entries that have no
            ' clock_out.
            If ddx.Config.getConfigBool("employee.timeclock.auto_clockout.enabled") = False Then
                Return
            End If
            Dim dbx = New MelreDorQuery(Of Emp_Timeclock)(ddx)
            dbx.AddWhere("clock_out", Nothing)
            dbx.Run()
            Dim oobs = dbx.List
            Dim dtn As Date = Date.Now
            Dim clockoutstr As String = ddx.Config.getConfigStr("employee.timeclock.auto_clockout.time")
            Dim clockouthour, clockoutminute As Byte
            Dim clockouttimedt As Date
            ' The time may be "H" or "H:MM"; a missing or unparsable value ends the run with
            ' nothing saved.
            Try
                If clockoutstr.Contains(":") Then
                    Dim parts = clockoutstr.Split(":"c)
                    clockouthour = CByte(parts(0))
                    clockoutminute = CByte(parts(1))
                Else
                    clockouthour = Byte.Parse(clockoutstr)
                    clockoutminute = 0
                End If
            Catch ex As Exception
                Return
            End Try
            clockouttimedt = New Date(dtn.Year, dtn.Month, dtn.Day, clockouthour, clockoutminute, 0)
            ' Once today's clock-out time has passed every open entry qualifies; before then only
            ' entries open at least one full day.
            Dim pastclockouttime As Boolean = dtn > clockouttimedt
            For Each ob In oobs
                ' Entries without a clock-in or an employee are left open.
                If ob.clock_in Is Nothing Then
                    Continue For
                End If
                If ob.employeeno Is Nothing Then
                    Continue For
                End If
                Dim tsp As TimeSpan = dtn - ob.clock_in.Value
                If tsp.TotalDays >= 1 Or pastclockouttime Then
                    ' The clock-out lands on the clock-in date, or on the next day when that time
                    ' is before the clock-in. Example: clock-in Monday 08:00 with "17:30", run
                    ' Tuesday 09:00, gives a clock-out of Monday 17:30.
                    Dim clockoutdt As Date = New Date(ob.clock_in.Value.Year, ob.clock_in.Value.Month, ob.clock_in.Value.Day, clockouthour, clockoutminute, 0)
                    If clockoutdt < ob.clock_in.Value Then clockoutdt = clockoutdt.AddDays(1)
                    ' A computed time still in the future is skipped, e.g. clock-in 20:00 today
                    ' with "17:30" gives 17:30 tomorrow, so the entry stays open.
                    If clockoutdt > dtn Then Continue For
                    ' If this setter raises PropertyChanged, the handler recalculates hours and
                    ' pay before the save.
                    ob.clock_out = clockoutdt
                    ob.note = "Auto Clock Out"
                    ddx.Save(ob)
                End If
            Next
        End Sub
    End Class
End Namespace
