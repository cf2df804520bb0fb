' Employee record built on the generated DD.Employee.Employees base. It gives new and loaded rows
' their defaults, finds or creates employees by first name or code, and works out security access
' from the employee's security group. It also validates required fields and any loaded child
' lists, and handles login, the timeclock and transport-ID lookup. The constructor creates every
' child collection and links it to this employee, and Init then starts a master on each of them
' except Images. Before a modified row is saved it is stamped with the editing user and the time,
' and passw values go through PropertyModify.
Imports MelreDorBase
Imports FirebirdSql.Data.FirebirdClient
Imports AppCore.Utils
Imports System.ComponentModel

Imports melredor.Common
Imports melredor.DD
Imports melredor.Employee

Namespace Employee


    Public Class Employees
        Inherits DD.Employee.Employees
        Implements IHasDocImage, IHasDocImageHelperSupport, ITransportable

        Private Sub Employees_AfterLoad() Handles Me.AfterLoad
            ' Rows stored with a zero minimum price level are given 10 on load, the same default
            ' that Init sets for new employees.
            If minimumpricelevel = 0 Then
                minimumpricelevel = 10
            End If
        End Sub

        Public WithEvents Leave As propEmp_Leave
        Public WithEvents SickLeave As propEmp_Leave_Sick
        Public WithEvents LeaveUnpaid As propEmp_Leave_Unpaid

        Public WithEvents Images As propEmp_Image

        Public WithEvents NormalEarnings As propEmp_Normal_Earnings
        Public WithEvents NormalDeductions As propEmp_Normal_Deductions

        Public WithEvents NormalCompanyContributions As propEmp_Normal_Companycontribution
        Public WithEvents NormalFringebenefits As propEmp_Normal_Fringebenefit

        ''' <summary>
        ''' Each collection is handed Me so its rows belong to this employee; every field is set
        ''' here, so none of them is Nothing after construction.
        ''' </summary>
        Public Sub New()

            Leave = New propEmp_Leave(Me)
            SickLeave = New propEmp_Leave_Sick(Me)
            LeaveUnpaid = New propEmp_Leave_Unpaid(Me)

            Images = New propEmp_Image(Me)

            NormalEarnings = New propEmp_Normal_Earnings(Me)
            NormalDeductions = New propEmp_Normal_Deductions(Me)

            NormalCompanyContributions = New propEmp_Normal_Companycontribution(Me)

            NormalFringebenefits = New propEmp_Normal_Fringebenefit(Me)

        End Sub

        ''' <summary>
        ''' Call on a new, unsaved employee before use: it sets it active, gives it the starting
        ''' password and price level, and calls NewMaster on each child collection except Images.
        ''' </summary>
        Public Sub Init()
            Me.aktief = True
            Me.passw = "123"
            Me.minimumpricelevel = 10

            Me.Leave.NewMaster()
            Me.SickLeave.NewMaster()
            Me.LeaveUnpaid.NewMaster()
            Me.NormalEarnings.NewMaster()
            Me.NormalDeductions.NewMaster()
            Me.NormalFringebenefits.NewMaster()
            Me.NormalCompanyContributions.NewMaster()

        End Sub


        ''' <summary>
        ''' Looks up an employee by first name, ignoring case, and creates and saves one when none
        ''' matches; the new employee's first name and empcode are both set to the name, and when
        ''' several match only the first is returned.
        ''' </summary>
        Public Shared Function forName(ddx As MelreDorContext, name As String) As Employees
            AssertIsNotNothingOrEmptyString(name)
            Dim dq As New MelreDorQuery(Of Employees)(ddx)
            dq.addWhereStringInsensitive("FIRSTNAME", name)
            dq.Run()
            If dq.List.Count = 0 Then
                Dim e As New Employees
                e.Init()
                e.firstname = name
                e.empcode = name
                ddx.BeginSave(False, False, Nothing, Nothing)
                ddx.Save(e)
                ddx.EndSave(False)
                Return e
            End If
            Return dq.List.First
        End Function

        Public Shared Function findByEmpCode(ddx As MelreDorContext, code As String) As Employees
            AssertIsNotNothingOrEmptyString(code)
            ' Codes are cut to 20 characters, so a 25-character code is looked up by its first 20;
            ' findByEmpCode does the same, so both lookups use the same key.
            If code.Length > 20 Then
                code = code.Substring(0, 20)
            End If
            Dim dq As New MelreDorQuery(Of Employees)(ddx)
            dq.addWhereStringInsensitive("empcode", code)
            dq.Run()
            If dq.List.Count = 0 Then
                Return Nothing
            End If
            Return dq.List.First
        End Function

        ''' <summary>
        ''' Same find-or-create as forName, but matched on empcode; a created employee gets the
        ''' truncated code and the given name, saved in its own BeginSave/EndSave block.
        ''' </summary>
        Public Shared Function forCode(ddx As MelreDorContext, code As String, name As String) As Employees
            AssertIsNotNothingOrEmptyString(code)
            AssertIsNotNothingOrEmptyString(name)
            If code.Length > 20 Then
                code = code.Substring(0, 20)
            End If

            Dim dq As New MelreDorQuery(Of Employees)(ddx)
            dq.addWhereStringInsensitive("empcode", code)
            dq.Run()
            If dq.List.Count = 0 Then
                Dim e As New Employees
                e.Init()
                e.firstname = name
                e.empcode = code
                ddx.BeginSave(False, False, Nothing, Nothing)
                ddx.Save(e)
                ddx.EndSave(False)
                Return e
            End If
            Return dq.List.First
        End Function

        Public Shared Function ActiveEmployees(ddx As MelreDorContext) As MelreDorBindingList(Of Employees)
            Return ddx.AllWhereProp(Of Employees)("aktief", True)
        End Function

        ''' <summary>
        ''' Reloads the security group, passing True as first argument where the other callers pass
        ''' False, and only when a group is set, then clears the context cache.
        ''' </summary>
        Public Sub ClearCache()
            If Me.securitygroupno.HasValue Then
                Me.loadSecuritygroup(True, False)
            End If

            _ddx.ClearCache()
        End Sub


        ''' <summary>
        ''' Resolves the signature to a security object through C_Security_Object.forName; the Type
        ''' and generic overloads below pass the type's FullName to this overload.
        ''' </summary>
        Public Function getSecurityAccess(obsig As String) As C_Security_Access
            Dim secob = C_Security_Object.forName(_ddx, obsig)
            Return getSecurityAccess(secob)
        End Function

        ''' <summary>
        ''' Two templates are built, one granting all four rights and one granting none, and both
        ''' are tied to this object and group, so whichever is returned carries the same context.
        ''' </summary>
        Public Function getSecurityAccess(secob As C_Security_Object) As C_Security_Access

            Dim acc As New C_Security_Access With {.can_create = True, .can_edit = True, .can_view = True, .can_delete = True}
            acc.setSecob(secob)
            acc.secgroupno = securitygroupno

            Dim accnone As New C_Security_Access With {.can_create = False, .can_edit = False, .can_view = False, .can_delete = False}
            accnone.setSecob(secob)
            accnone.secgroupno = securitygroupno


            ' An employee with no security group gets full access; there is no group to check
            ' against.
            If Not securitygroupno.HasValue Then
                Return acc 'system mode
            End If
            Me.loadSecuritygroup(False, False)
            acc.setSecgroup(Securitygroup)
            accnone.setSecgroup(Securitygroup)

            If Securitygroup.IsSystemAdministrator Then Return acc

            Dim secaccess As C_Security_Access
            ' When no object was found or no explicit rule exists for this object and group, the
            ' group's allow-by-default flag chooses between the full and the empty template.
            If secob Is Nothing Then
                secaccess = Nothing
            Else
                secaccess = C_Security_Access.secAccess(_ddx, secob.secobno, securitygroupno)
            End If

            If secaccess Is Nothing Then
                If Securitygroup.is_allow_by_default Then
                    secaccess = acc
                Else
                    secaccess = accnone
                End If

            End If

            Return secaccess
        End Function

        Public Function getSecurityAccess(obtype As Type) As C_Security_Access

            Dim obsig = obtype.FullName()
            Return getSecurityAccess(obsig)
        End Function

        Public Function getSecurityAccess(Of T)() As C_Security_Access

            Dim obsig = GetType(T).FullName()
            Return getSecurityAccess(obsig)
        End Function


        ''' <summary>
        ''' Unlike getSecurityAccess, this returns False when no security group is set.
        ''' </summary>
        Public Function is_allow_by_default() As Boolean
            If securitygroupno.HasValue Then
                Me.loadSecuritygroup(False, False)
                If Securitygroup.is_allow_by_default Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' All four required-field checks run before returning, so every missing field gets its own
        ''' column error; _error keeps only the last message, e.g. with firstname and empcode both
        ''' empty it ends as "EmpCode Required".
        ''' </summary>
        Public Function IsValid() As Boolean
            ClearErrors()
            _error = ""
            If Not securitygroupno.HasValue Then
                _error = "Security Group Required"
                SetColumnError("securitygroupno", _error)
            End If

            If String.IsNullOrEmpty(firstname) Then
                _error = "Firstname Required"
                SetColumnError("firstname", _error)
            End If
            If String.IsNullOrEmpty(lastname) Then
                _error = "Lastname Required"
                SetColumnError("lastname", _error)
            End If
            If String.IsNullOrEmpty(empcode) Then
                _error = "EmpCode Required"
                SetColumnError("empcode", _error)
            End If

            If Not String.IsNullOrEmpty(_error) Then Return False


            ' Child lists are validated only if already loaded, so unloaded children are never
            ' fetched here; the first invalid child stops validation and its error is set with an
            ' empty column name.
            If NormalEarnings.IsLoaded Then
                For Each earn In NormalEarnings
                    If Not earn.isValid() Then
                        SetColumnError("", earn.Error)
                        Return False
                    End If
                Next
            End If
            If NormalDeductions.IsLoaded Then
                For Each desc In NormalDeductions
                    If Not desc.isValid() Then
                        SetColumnError("", desc.Error)
                        Return False
                    End If
                Next
            End If
            If NormalFringebenefits.IsLoaded Then
                For Each bene In NormalFringebenefits
                    If Not bene.IsValid() Then
                        SetColumnError("", bene.Error)
                        Return False
                    End If
                Next
            End If
            If NormalCompanyContributions.IsLoaded Then
                For Each contr In NormalCompanyContributions
                    If Not contr.IsValid() Then
                        SetColumnError("", contr.Error)
                        Return False
                    End If
                Next
            End If
            Return True

        End Function

        ''' <summary>
        ''' Joins the two names with a space, so a missing lastname leaves a trailing space.
        ''' </summary>
        Public ReadOnly Property DisplayName As String
            Get
                Return String.Format("{0} {1}", firstname, lastname)
            End Get
        End Property

        ''' <summary>
        ''' With Firebird, subtracting timestamps gives a number of days, so age is in days: age 30
        ''' counts this employee's incomplete quotes dated more than 30 days ago.
        ''' </summary>
        Public Shared Function OldQuotesCount(ddx As MelreDorContext, empno As Integer, age As Integer) As Integer
            Return ddx.getSQLvalueInt(<sql>
                          SELECT
  count(*)
FROM
  QUOTE
WHERE
  QUOTE.COMPLETED = 0 AND QUOTE.EMPLOYEENO = @empno AND (current_timestamp - datequote) > @age
                      </sql>.Value, New With {.empno = empno, .age = age})
        End Function

        Public Shared Function FollowupCount(ddx As MelreDorContext, empno As Integer, sDate As DateTime, edate As DateTime) As Integer
            ' Both bounds go through the day-boundary helpers before the inclusive BETWEEN, so a
            ' range given with times of day is widened to the days' edges.
            edate = datetimeEndOfDay(edate)
            sDate = datetimeBeginOfDay(sDate)
            Return ddx.getSQLvalueInt("select count(*) from DBCONVERSATIONS where COMPLETED = 0 AND empno = @empno AND followupdate between @sdate and @edate", New With {.sdate = sDate, .edate = edate, .empno = empno})
        End Function

        Public Shared Function ActiveQuoteCount(ddx As MelreDorContext, empno As Integer) As Integer
            Return ddx.getSQLvalueInt(<sql>
                          SELECT
  count(*)
FROM
  QUOTE
WHERE
  QUOTE.COMPLETED = 0 AND
QUOTE.EMPLOYEENO = @empno
                      </sql>.Value, New With {.empno = empno})
        End Function

        Public ReadOnly Property IsEmailValid() As Boolean
            Get
                If String.IsNullOrEmpty(email) Then Return False
                If Not isValidEmail(email) Then Return False
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Loads the leave rows each time it is read and adds up leavetaken with its sign flipped:
        ''' rows of 2 and -5 give -2 + 5 = 3.
        ''' </summary>
        Public ReadOnly Property LeaveDaysBalance() As Decimal
            Get
                Dim days As Decimal = 0
                Me.Leave.Load(Nothing, False)
                For Each ed As Emp_Leave In Me.Leave
                    days += ed.leavetaken * -1
                Next

                Return days
            End Get
        End Property

        Public ReadOnly Property custom_bool1_YesNo() As String
            Get
                If custom_bool1 Then
                    Return "Yes"
                Else
                    Return "No"
                End If
            End Get
        End Property

#Region "IHasDocImage implementation"
        Public Function ImageCount() As Integer
            Return ImageCountTag(Nothing)
        End Function

        ''' <summary>
        ''' ImageCount passes Nothing as the tag.
        ''' </summary>
        Public Function ImageCountTag(tag As String) As Integer
            Return MelreDor.DDimageSupport.ImageCountTag(Me, tag)
        End Function
#End Region

#Region "IHasDocImageHelperSupport"
        ''' <summary>
        ''' Images is loaded before it is converted, so the helper always works on the stored rows.
        ''' </summary>
        Public Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) Implements IHasDocImage.getDocImages
            Me.Images.Load(Nothing, False)
            Return MelreDor.DDimageSupport.getDocImagesHelper(Me.Images)
        End Function

        Public Sub saveDocImages(dimgs As ComponentModel.BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
            MelreDor.DDimageSupport.saveDocImagesHelper(Of Emp_Image, Employees)(_ddx, dimgs, Me.Images, Me)
        End Sub

        ''' <summary>
        ''' Image factory for the doc-image helper: the new Emp_Image shares this employee's context
        ''' and is linked to both the document image and this employee.
        ''' </summary>
        Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
            Dim prodimg As New Emp_Image()
            prodimg._ddx = _ddx
            prodimg.setDocimg(img)
            prodimg.setEmployee(Me)
            Return prodimg
        End Function
#End Region


        ''' <summary>
        ''' Every save of a modified employee records the current time and the context's active
        ''' user.
        ''' </summary>
        Private Sub Employees_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
            editdate = Date.Now
            usereditno = _ddx.ActiveUserNo
        End Sub

#Region "ITransportable"
        'since we don't have employee numbers all companies share, we can use empcode
        Public Function TransportID() As String Implements ITransportable.TransportID

            Return empcode
        End Function

        ''' <summary>
        ''' Inverse of TransportID: the incoming empcode is resolved in the target context to its
        ''' local empno, or Nothing when no employee has that code.
        ''' </summary>
        Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
            Dim tgt = Employees.findByEmpCode(ddx, id)
            If tgt Is Nothing Then Return Nothing
            Return tgt.empno
        End Function
#End Region

#Region "timeclock"
        ''' <summary>
        ''' An open time clock is one with no clock_out; more than one open clock throws, none
        ''' returns Nothing.
        ''' </summary>
        Public Function GetActiveTimeClock(ddx As MelreDorContext) As Emp_Timeclock
            Dim q As New MelreDorQuery(Of Emp_Timeclock)(ddx)
            q.AddWhere("employeeno", Me.empno)
            q.AddWhere("clock_out", Nothing)
            q.Run()

            'sanity check
            If q.List.Count > 1 Then Throw New InvalidBizException("Employee has more than one active time clock!")

            If q.List.Count > 0 Then Return q.List(0)

            Return Nothing
        End Function

        ''' <summary>
        ''' Does nothing when there is no open clock; otherwise stamps the current time and saves it
        ''' in the given context.
        ''' </summary>
        Public Sub ClockOut(ddx As MelreDorContext)
            Dim tc = GetActiveTimeClock(ddx)
            If tc Is Nothing Then Return
            If tc.clock_out IsNot Nothing Then Return

            tc.clock_out = DateTime.Now
            ddx.Save(tc)

        End Sub
#End Region

        ''' <summary>
        ''' A password is stored as its salted hash; a value that already is one is kept as given.
        ''' </summary>
        Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
            ' Any other property, or a Nothing password, goes to the base unchanged.
            If propName = "passw" AndAlso value IsNot Nothing AndAlso Not IsPasswordHash(CStr(value)) Then Return HashPassword(CStr(value))
            Return MyBase.PropertyModify(propName, value)
        End Function

        ''' <summary>
        ''' Works in a fresh context; non-numeric input sets empno to -1, so the query compares
        ''' empno with -1 and matching falls to the case-insensitive empcode.
        ''' </summary>
        Public Shared Function CheckCredentials(usernoORempcode As String, password As String) As Employees
            Dim ddx = Main.newMelreDorContext()

            Dim empno As Integer
            If Not Integer.TryParse(usernoORempcode, empno) Then empno = -1
            Dim validate = ddx.getSQLvalues("SELECT empno FROM employees WHERE empno = @empno OR lower(empcode) = lower(@usernoempcode)", New With {.usernoempcode = usernoORempcode, .empno = empno})

            If validate.Count = 0 Then Throw New Exception("Could not find user")

            ' Only the first returned row is used when several employees match.
            empno = CInt(validate(0)("empno"))

            Dim emp = ddx.Load(Of Employees)(empno)

            ' Checks run in order: password, active flag, security group; the password message is
            ' in Japanese when the UI language is "ja".
            If Not PasswordMatches(emp.passw, password) Then

                If Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLowerInvariant() = "ja" Then
                    Throw New Exception("パスワードが正しくありません")
                Else
                    Throw New Exception("Password incorrect")
                End If

            End If

            If Not emp.aktief Then Throw New Exception("User not active")

            If Not emp.securitygroupno.HasValue Then Throw New Exception("User does not have security group")

            ' The security group is loaded before returning, so callers get it together with the
            ' employee.
            emp.loadSecuritygroup(False, False)

            Return emp
        End Function

        ''' <summary>
        ''' Leaves empcode as it was when either name is empty or there is no context.
        ''' </summary>
        Public Sub genEmpCode(Optional prefix As String = "")
            If String.IsNullOrEmpty(firstname) Then Return
            If String.IsNullOrEmpty(lastname) Then Return
            If _ddx Is Nothing Then Return

            Dim code = prefix
            ' Example: first name "Anna Maria", last name "Smith", no prefix gives
            ' "ANNAMARIASMITH"; if that code is taken, ANNAMARIASMITH2, then 3 and so on are tried
            ' until a free one is found.
            code &= String.Format("{0} {1}", firstname, lastname).Replace(" ", "").ToUpper()
            ' Cutting to 18 characters leaves room for a two-digit suffix within the 20 characters
            ' that lookups use.
            code = code.Substring(0, Math.Min(code.Length, 18))
            Dim idx = 1
            Dim testcode = code
            Dim cnt As Long = CLng(_ddx.getSQLvalue("SELECT count(*) FROM employees WHERE upper(empcode)=upper(@dbc)", New With {.dbc = testcode}))
            While cnt > 0
                idx += 1
                testcode = code & idx.ToString()
                cnt = CLng(_ddx.getSQLvalue("SELECT count(*) FROM employees WHERE upper(empcode)=upper(@dbc)", New With {.dbc = testcode}))
            End While

            Me.empcode = testcode
        End Sub

    End Class
End Namespace
