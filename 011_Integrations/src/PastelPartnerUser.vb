Public Class PastelPartnerUser
    Inherits PastelPartnerBase

    ''' <summary>
    ''' Called for each ACCUSER record that Deliver passes in Run. FillStruct copies the fields in
    ''' bits into k.
    ''' </summary>
    Private Sub Import(ddx As melredor.MelreDorContext, bits() As String)
        Dim k As New ACCUSER
        PastelPartner.FillStruct(Of ACCUSER)(bits, k)

        ' A blank or whitespace-only password skips the user. This check also guarantees that
        ' Password(0) below has a character to read.
        If String.IsNullOrWhiteSpace(k.Password) Then

            Exit Sub

        End If


        ' Asc gives the character code of the first password character, for example 1 for Chr(1).
        Dim noadmin = Asc(k.Password(0))

        ' A password starting with Chr(1) skips the user unless ID is 1. For example, ID 3 is
        ' skipped, while ID 1 goes on to be imported.
        If noadmin = 1 And k.ID <> 1 Then

            Exit Sub

        End If


        Dim e As New melredor.Employee.Employees
        e.Init()
        e.firstname = k.Description
        ' The ID comes first: ID 4 with Description "Clerk" gives empcode "4 Clerk". That same
        ' code is the key for the duplicate lookup below.
        e.empcode = String.Format("{1} {0}", k.Description, k.ID)
        e.lastname = k.Description

        ' An employee with this code already exists, so nothing is saved and no mapping is
        ' recorded for this ID.
        Dim c = melredor.Employee.Employees.findByEmpCode(ddx, e.empcode)
        If Not c Is Nothing Then Exit Sub


        ' The keys are TypeofUser values. A TypeofUser outside 1 to 5 leaves securitygroupno as it
        ' stood after Init.
        Dim sgmapping As New Dictionary(Of Integer, String)
        sgmapping(1) = "System Administrator"
        sgmapping(2) = "Full Accounting"
        sgmapping(3) = "Update Batches"
        sgmapping(4) = "No Update"
        sgmapping(5) = "View Only"

        ' ID 0 is always put in type 1, which is the "System Administrator" group.
        If (k.ID = 0) Then k.TypeofUser = 1

        If sgmapping.ContainsKey(k.TypeofUser) Then

            Dim sg = melredor.Common.C_Security_Group.forName(ddx, sgmapping(k.TypeofUser))
            ' The group is changed and saved only for type 1.
            If k.TypeofUser = 1 Then
                sg.is_allow_by_default = True
                ddx.Save(sg)
            End If
            e.securitygroupno = sg.secgroupno


        End If

        e.email = k.EmailAddress


        ' The employee is saved before setMapping reads e.empno. _empcount counts only the users
        ' that get this far.
        ddx.Save(e)
        _empcount += 1

        setMapping(Of melredor.Employee.Employees)(CStr(k.ID), e.empno)

    End Sub

    ''' <summary>
    ''' Shared so that other import modules can pass in their own importmod, whose mappings are
    ''' checked and updated. It first uses an existing mapping for Salesman, then an employee whose
    ''' empcode equals Salesman, and failing both creates one named Salesman with lastname "Sales"
    ''' in the "Sales Person" group. The mapping is set in both of the latter cases, so a later call
    ''' with the same Salesman returns from the first branch.
    ''' </summary>
    Public Shared Function CreateSalesPerson(importmod As PastelPartnerBase, ddx As melredor.MelreDorContext, Salesman As String) As Integer
        If importmod.hasLocalID(Of melredor.Employee.Employees)(Salesman) Then
            Return importmod.getLocalID(Of melredor.Employee.Employees)(Salesman)
        Else
            Dim emp = melredor.Employee.Employees.findByEmpCode(ddx, Salesman)
            If emp Is Nothing Then


                emp = New melredor.Employee.Employees
                emp.Init()
                emp.empcode = Salesman
                emp.firstname = Salesman
                emp.lastname = "Sales"
                emp.setSecuritygroup(melredor.Common.C_Security_Group.forName(ddx, "Sales Person"))
                ddx.Save(emp)


            End If
            importmod.setMapping(Of melredor.Employee.Employees)(Salesman, emp.empno)
            Return emp.empno
        End If
    End Function


    Public Overrides Sub Run(ddx As melredor.MelreDorContext)


        ' All employees are moved to group 1 first, so deleting the other groups next leaves no
        ' employee in a removed group.
        ddx.runSQL("update employees set securitygroupno = 1")

        ' After this, group 1 is the only security group left.
        ddx.runSQL("delete from C_SECURITY_GROUP where secgroupno > 1")

        ' Each ACCUSER record reaches Import through this lambda, and Import uses the same ddx.
        Deliver("ACCUSER", Sub(ByRef bits() As String) Import(ddx, bits), True, True)



        ' Runs after the import, so that employee 1 exists and sits in group 1 whatever the import
        ' did. An existing employee 1 keeps its password; a missing one is added with the default
        ' password that Employees.Init gives.
        ddx.runSQL("MERGE INTO employees e USING rdb$database ON e.empno = 1 WHEN MATCHED THEN UPDATE SET e.securitygroupno = 1 WHEN NOT MATCHED THEN INSERT (empno,passw,securitygroupno) VALUES (1,'123',1)")
    End Sub

    ''' <summary>
    ''' Holds one ACCUSER record as filled by FillStruct. Import reads only Password, ID,
    ''' Description, TypeofUser and EmailAddress.
    ''' </summary>
    Public NotInheritable Class ACCUSER

        Public Password As String
        ''' <summary>
        ''' A Byte, so IDs run from 0 to 255, and CStr turns ID 4 into the mapping key "4".
        ''' </summary>
        Public ID As Byte
        Public Description As String
        Public AccessTable As String
        Public LastDate As Date
        Public AutoZoom As Boolean
        Public NextNumber1 As String
        Public NextNumber2 As String
        Public NextNumber3 As String
        Public NextNumber4 As String
        Public NextNumber5 As String
        Public NextNumber6 As String
        Public NextNumber7 As String
        Public NextNumber8 As String
        Public NextNumber9 As String
        Public NextNumber10 As String
        Public NextNumber11 As String
        Public PrMethod1 As Byte
        Public PrMethod2 As Byte
        Public PrMethod3 As Byte
        Public PrMethod4 As Byte
        Public PrMethod5 As Byte
        Public PrMethod6 As Byte
        Public PrMethod7 As Byte
        Public PrMethod8 As Byte
        Public PrMethod9 As Byte
        Public PrMethod10 As Byte
        Public PrMethod11 As Byte
        Public PaperStyle1 As Byte
        Public PaperStyle2 As Byte
        Public PaperStyle3 As Byte
        Public PaperStyle4 As Byte
        Public PaperStyle5 As Byte
        Public PaperStyle6 As Byte
        Public PaperStyle7 As Byte
        Public PaperStyle8 As Byte
        Public PaperStyle9 As Byte
        Public PaperStyle10 As Byte
        Public PaperStyle11 As Byte
        Public Copies1 As Byte
        Public Copies2 As Byte
        Public Copies3 As Byte
        Public Copies4 As Byte
        Public Copies5 As Byte
        Public Copies6 As Byte
        Public Copies7 As Byte
        Public Copies8 As Byte
        Public Copies9 As Byte
        Public Copies10 As Byte
        Public Copies11 As Byte
        Public OnLine1 As Byte
        Public OnLine2 As Byte
        Public OnLine3 As Byte
        Public OnLine4 As Byte
        Public OnLine5 As Byte
        Public OnLine6 As Byte
        Public OnLine7 As Byte
        Public OnLine8 As Byte
        Public OnLine9 As Byte
        Public OnLine10 As Byte
        Public OnLine11 As Byte
        Public CodeMethod1 As Byte
        Public CodeMethod2 As Byte
        Public CodeMethod3 As Byte
        Public CodeMethod4 As Byte
        Public CodeMethod5 As Byte
        Public CodeMethod6 As Byte
        Public CodeMethod7 As Byte
        Public CodeMethod8 As Byte
        Public CodeMethod9 As Byte
        Public CodeMethod10 As Byte
        Public CodeMethod11 As Byte
        Public PeriodInUse1 As Integer
        Public PeriodInUse2 As Integer
        Public PeriodInUse3 As Integer
        Public PeriodInUse4 As Integer
        Public PeriodInUse5 As Integer
        Public PeriodInUse6 As Integer
        Public PeriodInUse7 As Integer
        Public PeriodInUse8 As Integer
        Public PeriodInUse9 As Integer
        Public PeriodInUse10 As Integer
        Public PeriodInUse11 As Integer
        Public UseUserDef1 As String
        Public UseUserDef2 As String
        Public UseUserDef3 As String
        Public UseUserDef4 As String
        Public UseUserDef5 As String
        Public UseUserDef6 As String
        Public UseUserDef7 As String
        Public UseUserDef8 As String
        Public UseUserDef9 As String
        Public UseUserDef10 As String
        Public UseUserDef11 As String
        Public QuickMode1 As String
        Public QuickMode2 As String
        Public QuickMode3 As String
        Public QuickMode4 As String
        Public QuickMode5 As String
        Public QuickMode6 As String
        Public QuickMode7 As String
        Public QuickMode8 As String
        Public QuickMode9 As String
        Public QuickMode10 As String
        Public QuickMode11 As String
        Public TypeofUser As Integer
        Public UseEnter As Boolean
        Public POSSupervisor As Boolean
        Public AutoInvoke As Boolean
        Public CDTot As Decimal
        Public ShiftStatus As Integer
        Public CDrawer1 As Integer
        Public CDrawer2 As Integer
        Public ParSer1 As Integer
        Public ParSer2 As Integer
        Public PortNumber1 As Integer
        Public PortNumber2 As Integer
        Public SendChars1 As String
        Public SendChars2 As String
        Public BaudRate1 As Decimal
        Public BaudRate2 As Decimal
        Public Parity1 As String
        Public Parity2 As String
        Public DataBits1 As Integer
        Public DataBits2 As Integer
        Public StopBits1 As Integer
        Public StopBits2 As Integer
        Public ODCheque As Integer
        Public ODCreditCard As Integer
        Public ODVouchers As Integer
        Public ShowMoreLines As Boolean
        Public PolDisplayDescs1 As String
        Public PolDisplayDescs2 As String
        Public PolDisplayDescs3 As String
        Public PolDisplayDescs4 As String
        Public ShowDesc As Boolean
        Public NextTimesheetNo As String
        Public DefaultStoreCode As String
        Public EmailAddress As String


    End Class


    Public Overrides Property Name As String = "User"

    ''' <summary>
    ''' Starts at 0 and is only incremented in Import. Run does not reset it.
    ''' </summary>
    Dim _empcount As Integer = 0


End Class
