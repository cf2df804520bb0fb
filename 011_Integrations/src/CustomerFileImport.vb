' Imports customers from a column-mapped file, one row at a time, and creates or updates each
' customer with its first contact, billing and delivery addresses and bank details. It also
' gathers aged opening balances into one journal. The handlers for the base class's Pre, OnRow and
' After events share `_journal`: Pre creates it, OnRow adds lines to it, and After posts it or
' saves it unposted. `OpeningBalancesGLAccNo` must be set before rows are processed, and `Check`
' enforces this. `SettingsToD` and `SettingsFromD` carry the column choices and the GL account
' between runs.
Imports System.ComponentModel
Imports melredor
Imports melredor.Utils
Imports melredor.Controls.DirectMemo
Imports melredor.Utils.NumCon
Imports AppCore.Utils

Public Class CustomerFileImport
    Inherits Integrations.FileImportBase
    ''' <summary>
    ''' Registers each file column under an internal key that OnRow reads through getValues and
    ''' getMap. The lookup columns take their header labels from configuration, so those labels
    ''' follow the configured field names. Only the code and the name are marked Required.
    ''' </summary>
    Public Sub New(ByVal ddx As MelreDorContext)
        ' The customer code is the match key: OnRow looks up an existing customer by this value
        ' before deciding whether to create one.
        addMap("Customer Code [Required]", "dbcode").Required = True
        addMap("Name/Last Name [Required]", "name").Required = True
        addMap("First Name", "firstname")
        addMap("Active", "aktief")
        addMap("Registered Name", "nameregistered")
        addMap("Identity Number", "identitynumber")
        addMap("Tel.No.", "tel")
        addMap("Fax.No.", "fax")
        addMap("Credit Limit", "creditlimit")
        addMap("Initial", "initial")
        addMap("VAT registration", "vatregistration")
        addMap("Company Reg. No.", "companyno")
        addMap("Memo", "memo")
        addMap("Payment Terms (in days)", "paymentterms")
        addMap("Title", "title")
        addMap(ddx.Config.getConfigStr("dbmaster.label.StatusNo1", True), "status1")
        addMap(ddx.Config.getConfigStr("dbmaster.label.StatusNo2", True), "status2")
        addMap(ddx.Config.getConfigStr("dbmaster.label.group", True), "group")
        addMap(ddx.Config.getConfigStr("dbmaster.label.groupdifno", True), "groupdif")
        addMap(ddx.Config.getConfigStr("dbmaster.label.groupsize", True), "groupsize")
        addMap(ddx.Config.getConfigStr("dbmaster.label.interaction", True), "interaction")
        addMap(ddx.Config.getConfigStr("dbmaster.label.leadrating", True), "leadrating")
        addMap(ddx.Config.getConfigStr("dbmaster.label.leadsource", True), "leadsource")
        addMap(ddx.Config.getConfigStr("dbmaster.label.leadstatus", True), "leadstatus")
        addMap(ddx.Config.getConfigStr("dbmaster.label.salespipeline", True), "pipeline")
        addMap(ddx.Config.getConfigStr("dbmaster.label.area", True), "area")
        addMap(ddx.Config.getConfigStr("dbmaster.label.route", True), "route")
        ' Dotted keys group the columns by the object they fill in OnRow: the first contact, the
        ' billing and delivery addresses, the aged balances and the bank details.
        addMap("Contact Name", "contact.name")
        addMap("Contact Email", "contact.email")
        addMap("Contact Cell.No.", "contact.cellno")
        addMap("Billing Adr Line 1", "billing.address1")
        addMap("Billing Adr Line 2", "billing.address2")
        addMap("Billing Adr Line 3", "billing.address3")
        addMap("Billing Adr Line 4", "billing.address4")
        addMap("Billing Adr Suburb", "billing.suburb")
        addMap("Billing Adr City", "billing.city")
        addMap("Billing Adr Province", "billing.province")
        addMap("Billing Adr Country", "billing.country")
        addMap("Billing Adr Postcode", "billing.postcode")
        addMap("Delivery Adr Line 1", "delivery.address1")
        addMap("Delivery Adr Line 2", "delivery.address2")
        addMap("Delivery Adr Line 3", "delivery.address3")
        addMap("Delivery Adr Line 4", "delivery.address4")
        addMap("Delivery Adr Suburb", "delivery.suburb")
        addMap("Delivery Adr City", "delivery.city")
        addMap("Delivery Adr Province", "delivery.province")
        addMap("Delivery Adr Country", "delivery.country")
        addMap("Delivery Adr Postcode", "delivery.postcode")
        ' Each age bucket becomes a separate journal line dated on the first of a month. The
        ' current bucket uses this month, the 30 bucket one month back, and so on, up to six
        ' months back for the 180 bucket.
        addMap("Age Analysis Current", "age.current")
        addMap("Age Analysis 30", "age.30")
        addMap("Age Analysis 60", "age.60")
        addMap("Age Analysis 90", "age.90")
        addMap("Age Analysis 120", "age.120")
        addMap("Age Analysis 150", "age.150")
        addMap("Age Analysis 180", "age.180")
        addMap("Birthday - Day", "birthday_day")
        addMap("Birthday - Month", "birthday_month")
        addMap("Paid By Customer Code", "paidby_dbcode")
        addMap("Account Manager (empcode)", "accountmanager_empcode")
        addMap("Bank Name", "bank.name")
        addMap("Bank Branch Code", "bank.branchcode")
        addMap("Bank Account Type", "bank.account.type")
        addMap("Bank Account Number", "bank.account.number")

    End Sub

    ''' <summary>
    ''' Call before importing: OnRow converts `OpeningBalancesGLAccNo` to a plain Integer, and that
    ''' conversion throws when no account is set.
    ''' </summary>
    Sub Check()
        If Not OpeningBalancesGLAccNo.HasValue Then
            Throw New InvalidBizException("Opening Balance GL Account Required")
        End If
    End Sub

    ''' <summary>
    ''' One journal for the whole run, shared across every row; it stays Nothing until Pre runs, so
    ''' OnRow and After depend on Pre having been raised first.
    ''' </summary>
    Dim _journal As Customer.Db_Journal = Nothing
    ''' <summary>
    ''' Starts a fresh journal for each run so that lines from an earlier run are never carried
    ''' over.
    ''' </summary>
    Private Sub CustomerFileImport_Pre(ByVal ddx As MelreDorContext) Handles Me.Pre
        _journal = New Customer.db_journal
        _journal.Init(ddx)
        _journal.description = "Import Balances"
    End Sub
    ''' <summary>
    ''' A valid journal is processed. An invalid one is stored with its lines and not processed, and
    ''' a notice records its number and error. If no row added a line, nothing is saved.
    ''' </summary>
    Private Sub CustomerFileImport_After(ByVal ddx As MelreDorContext) Handles Me.After
        ReportProgress(99, "Posting Journal")
        If _journal.isValid Then
            _journal.Process(ddx)
        Else
            ' The Count is converted implicitly to Boolean, so any nonzero line count counts as
            ' true.
            If _journal.Details.Count Then
                ddx.Save(_journal)
                _journal.Details.Save(ddx)
                Me.Notices.Add(String.Format("Customer Journal {0} - {1}", _journal.journalno, _journal.Error))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The GL account that takes the other side of every opening-balance line; Nothing means it has
    ''' not been chosen yet.
    ''' </summary>
    Private _OpeningBalancesGLAccNo As Integer? = Nothing
    Property OpeningBalancesGLAccNo As Integer?
        Get
            Return _OpeningBalancesGLAccNo
        End Get
        Set(ByVal value As Integer?)
            _OpeningBalancesGLAccNo = value
            PropertyHasChanged("OpeningBalancesGLAccNo")
        End Set
    End Property

    ''' <summary>
    ''' Handles one file row: it finds or creates the customer, applies the mapped fields, saves the
    ''' customer, then updates the contact, both addresses, the journal lines and the bank details
    ''' in that order.
    ''' </summary>
    Private Sub CustomerFileImport_OnRow(ByVal ddx As MelreDorContext, ByVal row As System.Collections.Generic.Dictionary(Of Integer, String)) Handles Me.OnRow
        Dim im = getValues(row)
        Dim cust = Customer.Dbmaster.forDbCode(ddx, im("dbcode"))

        Dim newcrm = False
        ' An unknown code creates a new customer, marked active by default, which the Active
        ' column can still override.
        If cust Is Nothing Then
            cust = New Customer.Dbmaster
            cust.Init(ddx)
            cust.aktief = True
            newcrm = True
        End If

        ' Decides whether a column may write its field. An unmapped column never writes. A new
        ' customer takes every mapped column. An existing customer takes only the columns whose
        ' Update flag is set, so re-importing a file never overwrites fields the user left
        ' unticked.
        Dim UpdateValue As Func(Of String, Boolean) = Function(k)
                                                          Dim colmap = getMap(k)
                                                          If Not colmap.ColumnIndex.HasValue Then
                                                              Return False
                                                          End If
                                                          If newcrm Then Return True
                                                          Return colmap.Update
                                                      End Function

        ' Adds a non-empty cell check on top of `UpdateValue`. Lookup fields guarded by it are
        ' therefore never cleared by a blank cell, while plain text fields guarded only by
        ' `UpdateValue` can be blanked.
        Dim HasValue As Func(Of String, Boolean) = Function(k)
                                                       If im(k) Is Nothing Then Return False
                                                       If String.IsNullOrEmpty(im(k)) Then Return False
                                                       Return UpdateValue(k)
                                                   End Function


        ' The code is assigned on every row whatever the mapping says, because it identifies the
        ' record.
        cust.dbcode = im("dbcode")
        If UpdateValue("name") Then
            cust.name = im("name")
        End If
        If UpdateValue("firstname") Then
            cust.firstname = im("firstname")
        End If

        If UpdateValue("aktief") Then
            ' CBool must be able to convert the cell text; an empty or unrecognised value makes it
            ' throw and stops this row.
            cust.aktief = CBool(im("aktief"))
        End If
        If UpdateValue("nameregistered") Then
            cust.nameregistered = im("nameregistered")
        End If
        If UpdateValue("identitynumber") Then
            cust.identitynumber = im("identitynumber")
        End If
        If UpdateValue("tel") Then
            cust.tel = im("tel")
        End If
        If UpdateValue("fax") Then
            cust.fax = im("fax")
        End If
        If UpdateValue("creditlimit") Then
            cust.creditlimit = im("creditlimit")
        End If
        If UpdateValue("initial") Then
            cust.initial = im("initial")
        End If
        If UpdateValue("vatregistration") Then
            cust.vatregistration = im("vatregistration")
        End If
        If UpdateValue("memo") Then
            cust.memo = im("memo")
        End If
        If UpdateValue("companyno") Then
            cust.companyno = im("companyno")
        End If

        ' From here on, the cell text is resolved through each lookup's forDays or forName method,
        ' and the customer stores only the resulting number or id.
        If HasValue("paymentterms") Then
            cust.paymenttermsno = Customer.Dbpaymentterms.forDays(ddx, im("paymentterms")).paymenttermsno
        End If

        If HasValue("title") Then
            cust.titleno = Common.C_Title.forName(ddx, im("title")).titleno
        End If

        If HasValue("status1") Then
            cust.statusno1 = Customer.Dbstatus1.forName(ddx, im("status1")).statusno
        End If

        If HasValue("status2") Then
            cust.statusno2 = Customer.Dbstatus2.forName(ddx, im("status2")).statusno
        End If
        If HasValue("group") Then
            cust.groupno = Customer.Dbgroups.forName(ddx, im("group"), Nothing).groupno
        End If

        If HasValue("groupdif") Then
            cust.groupdifno = Customer.Dbgroupdifferentiation.forName(ddx, im("groupdif"), Nothing).groupdifno
        End If

        If HasValue("groupsize") Then
            cust.groupsizeno = Customer.Dbgroupsize.forName(ddx, im("groupsize")).groupsizeno
        End If

        If HasValue("interaction") Then
            cust.interactionno = Customer.Dbinteractions.forName(ddx, im("interaction")).interactionno
        End If

        If HasValue("leadrating") Then
            cust.leadratingno = Customer.Dbleadrating.forName(ddx, im("leadrating")).leadratingno
        End If
        If HasValue("leadsource") Then
            cust.leadsourceno = Customer.Dbleadsource.forName(ddx, im("leadsource")).leadsourceno
        End If
        If HasValue("leadstatus") Then
            cust.leadstatusno = Customer.Dbleadstatus.forName(ddx, im("leadstatus")).leadstatusno
        End If

        If HasValue("pipeline") Then
            cust.pipelineno = Customer.Dbsalespipeline.forName(ddx, im("pipeline"), Nothing).pipelineno
        End If
        If HasValue("area") Then
            cust.areano = Customer.Dbarea.forName(ddx, im("area")).areano
        End If
        If HasValue("route") Then
            cust.routno_id = Customer.Dbroute.forName(ddx, im("route")).id
        End If


        If HasValue("birthday_day") Then
            cust.birthday_day = im("birthday_day")
        End If

        If HasValue("birthday_month") Then
            cust.birthday_month = im("birthday_month")
        End If

        ' An employee code that finds no employee leaves the current account manager unchanged
        ' instead of clearing it.
        If HasValue("accountmanager_empcode") Then
            Dim accman = Employee.Employees.findByEmpCode(ddx, im("accountmanager_empcode"))
            If Not accman Is Nothing Then
                cust.clerkno_empno = accman.empno
            End If
        End If
        
        
        ' The customer is saved here, before the paid-by link, contacts and addresses are handled,
        ' so that each of those works with a stored customer.
        ddx.Save(cust)

        If HasValue("paidby_dbcode") Then
            ' The paid-by customer is looked up by its own customer code and linked after the
            ' first save; the save near the end of this method keeps the link.
            cust.setPaidby(Customer.Dbmaster.forDbCode(ddx, im("paidby_dbcode")))
        End If

        ' Only the first contact is maintained. If the customer has none, one is created;
        ' otherwise the existing first contact is reused.
        cust.Contacts.Load(Nothing, False)
        Dim contact As Customer.Dbcontactdetail
        If cust.Contacts.Count = 0 Then
            contact = cust.Contacts.AddNew
            contact.Init()
        Else
            contact = cust.Contacts(0)
        End If
        ' These four permissions are set on every import, so they replace whatever an existing
        ' first contact had, even when no contact columns are mapped.
        contact.accounts = True
        contact.receive_quote = True
        contact.allowcalls = True
        contact.allowemail = True

        If UpdateValue("contact.name") Then contact.name = im("contact.name")
        If UpdateValue("contact.email") Then contact.emailaddress = im("contact.email")
        If UpdateValue("contact.cellno") Then contact.cellno = im("contact.cellno")

        cust.Contacts.Save(ddx)

        Dim adr = cust.BillingAddress

        ' A missing billing address is created with its country cleared, attached to this customer
        ' and typed as billing, so the lookups below fill it from the file.
        If adr Is Nothing Then
            adr = New Customer.Dbmasteraddress
            adr.Init(ddx)
            adr.countryno = Nothing
            adr.setCust(cust)
            adr.addresstypeno = Common.C_Addresstype.Billing(ddx).addresstypeno
        End If


        If UpdateValue("billing.address1") Then adr.add1 = im("billing.address1")
        If UpdateValue("billing.address2") Then adr.add2 = im("billing.address2")
        Dim add3list As New List(Of String)
        If Not String.IsNullOrEmpty(im("billing.address3")) Then
            add3list.Add(im("billing.address3"))
        End If
        If Not String.IsNullOrEmpty(im("billing.address4")) Then
            add3list.Add(im("billing.address4"))
        End If
        Dim adr3 As String = Join(add3list.ToArray, ",")

        ' If either line is updatable, add3 is replaced, and this happens even when both cells are
        ' blank, which clears it.
        If UpdateValue("billing.address3") Or UpdateValue("billing.address4") Then
            adr.add3 = adr3
        End If

        ' The postcode is set before the city because the city lookup uses both the city name and
        ' `adr.zipcode`.
        If UpdateValue("billing.postcode") Then adr.zipcode = im("billing.postcode")

        If HasValue("billing.city") Then adr.cityno = Common.C_Town.CityFromNameZip(im("billing.city"), adr.zipcode, ddx).townno
        ' A suburb is resolved only after a city number exists, since its lookup is scoped by city
        ' and postcode.
        If adr.cityno.HasValue Then
            If HasValue("billing.suburb") Then adr.subburbno = Common.C_Suburb.fromNameCity(ddx, im("billing.suburb"), adr.cityno, adr.zipcode).suburbno
        End If
        ' The country is set before the province because the province lookup is scoped by
        ' `adr.countryno`.
        If HasValue("billing.country") Then adr.countryno = Common.C_Country.forName(ddx, im("billing.country")).countryno
        If HasValue("billing.province") Then adr.provinceno = Common.C_Province.forNameCountry(ddx, im("billing.province"), adr.countryno).provinceno

        ddx.Save(adr)

        ' The delivery address follows the same steps as billing. A missing one is created with
        ' the delivery address type.
        adr = cust.DeliveryAddress

        If adr Is Nothing Then
            adr = New Customer.Dbmasteraddress
            adr.Init(ddx)
            adr.countryno = Nothing
            adr.setCust(cust)
            adr.addresstypeno = Common.C_Addresstype.Delivery(ddx).addresstypeno
        End If


        If UpdateValue("delivery.address1") Then adr.add1 = im("delivery.address1")
        If UpdateValue("delivery.address2") Then adr.add2 = im("delivery.address2")

        add3list.Clear()
        If Not String.IsNullOrEmpty(im("delivery.address3")) Then
            add3list.Add(im("delivery.address3"))
        End If
        If Not String.IsNullOrEmpty(im("delivery.address4")) Then
            add3list.Add(im("delivery.address4"))
        End If
        adr3 = Join(add3list.ToArray, ",")

        If UpdateValue("delivery.address3") Or UpdateValue("delivery.address4") Then
            adr.add3 = adr3
        End If

        If UpdateValue("delivery.postcode") Then adr.zipcode = im("delivery.postcode")

        If HasValue("delivery.city") Then adr.cityno = Common.C_Town.CityFromNameZip(im("delivery.city"), adr.zipcode, ddx).townno
        If adr.cityno.HasValue Then
            If HasValue("delivery.suburb") Then adr.subburbno = Common.C_Suburb.fromNameCity(ddx, im("delivery.suburb"), adr.cityno, adr.zipcode).suburbno
        End If
        If HasValue("delivery.country") Then adr.countryno = Common.C_Country.forName(ddx, im("delivery.country")).countryno
        If HasValue("delivery.province") Then adr.provinceno = Common.C_Province.forNameCountry(ddx, im("delivery.province"), adr.countryno).provinceno

        ddx.Save(adr)

        ' The customer is saved again so that the paid-by change made after the first save is
        ' kept.
        ddx.Save(cust)

        ' Every balance line is dated from the first day of the current month. With day 1 as the
        ' anchor, subtracting months never runs into a shorter month's end.
        Dim dt1 As Date = DateFirstDayOfMonth(Today)
        ' This conversion throws if no opening-balance account has been set, which is why `Check`
        ' must run first.
        Dim di1 As Integer = OpeningBalancesGLAccNo
        Dim balc As Decimal = coalesce(im("age.current"), 0)
        Dim bal30 As Decimal = coalesce(im("age.30"), 0)
        Dim bal60 As Decimal = coalesce(im("age.60"), 0)
        Dim bal90 As Decimal = coalesce(im("age.90"), 0)
        Dim bal120 As Decimal = coalesce(im("age.120"), 0)
        Dim bal150 As Decimal = coalesce(im("age.150"), 0)
        Dim bal180 As Decimal = coalesce(im("age.180"), 0)

        ' Buckets the customer may not update are zeroed, so an existing customer without the
        ' Update flag on a bucket gets no journal line for it.
        If Not UpdateValue("age.current") Then
            balc = 0
        End If
        If Not UpdateValue("age.30") Then
            bal30 = 0
        End If
        If Not UpdateValue("age.60") Then
            bal60 = 0
        End If
        If Not UpdateValue("age.90") Then
            bal90 = 0
        End If
        If Not UpdateValue("age.120") Then
            bal120 = 0
        End If
        If Not UpdateValue("age.150") Then
            bal150 = 0
        End If
        If Not UpdateValue("age.180") Then
            bal180 = 0
        End If

        Dim l As Customer.Db_Journal_Detail

        ' A zero bucket adds no line. Otherwise one line goes to the opening-balance GL account
        ' for this customer with VAT not applicable: a positive amount is a debit, and a negative
        ' one becomes a credit of its absolute value, so -250 is recorded as a credit of 250.
        If Not balc = 0 Then
            l = _journal.addLine
            l.setCustomer(cust)
            l.glaccno = di1
            l.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
            l.description = "Import"
            If balc > 0 Then
                l.debit = balc
            Else
                l.credit = Math.Abs(balc)
            End If
            ' Subtracting zero months keeps the current bucket in this month.
            l.transdate = DateSerial(dt1.Year, dt1.Month - 0, dt1.Day)
        End If

        If Not bal30 = 0 Then
            l = _journal.addLine
            l.setCustomer(cust)
            l.glaccno = di1
            l.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
            l.description = "Import"
            If bal30 > 0 Then
                l.debit = bal30
            Else
                l.credit = Math.Abs(bal30)
            End If
            ' DateSerial rolls months below 1 into the previous year. In January, for example,
            ' Month - 1 gives 0, which becomes December of the previous year.
            l.transdate = DateSerial(dt1.Year, dt1.Month - 1, dt1.Day)
        End If

        If Not bal60 = 0 Then
            l = _journal.addLine
            l.setCustomer(cust)
            l.glaccno = di1
            l.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
            l.description = "Import"
            If bal60 > 0 Then
                l.debit = bal60
            Else
                l.credit = Math.Abs(bal60)
            End If
            ' The 60 bucket is dated two months back, on day 1.
            l.transdate = DateSerial(dt1.Year, dt1.Month - 2, dt1.Day)
        End If


        If Not bal90 = 0 Then
            l = _journal.addLine
            l.setCustomer(cust)
            l.glaccno = di1
            l.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
            l.description = "Import"
            If bal90 > 0 Then
                l.debit = bal90
            Else
                l.credit = Math.Abs(bal90)
            End If
            ' In February, Month - 3 gives -1, which DateSerial turns into November of the
            ' previous year.
            l.transdate = DateSerial(dt1.Year, dt1.Month - 3, dt1.Day)
        End If

        If Not bal120 = 0 Then
            l = _journal.addLine
            l.setCustomer(cust)
            l.glaccno = di1
            l.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
            l.description = "Import"
            If bal120 > 0 Then
                l.debit = bal120
            Else
                l.credit = Math.Abs(bal120)
            End If
            ' The 120 bucket is dated four months back.
            l.transdate = DateSerial(dt1.Year, dt1.Month - 4, dt1.Day)
        End If

        If Not bal150 = 0 Then
            l = _journal.addLine
            l.setCustomer(cust)
            l.glaccno = di1
            l.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
            l.description = "Import"
            If bal150 > 0 Then
                l.debit = bal150
            Else
                l.credit = Math.Abs(bal150)
            End If
            ' The 150 bucket is dated five months back.
            l.transdate = DateSerial(dt1.Year, dt1.Month - 5, dt1.Day)
        End If

        If Not bal180 = 0 Then
            l = _journal.addLine
            l.setCustomer(cust)
            l.glaccno = di1
            l.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
            l.description = "Import"
            If bal180 > 0 Then
                l.debit = bal180
            Else
                l.credit = Math.Abs(bal180)
            End If
            ' The 180 bucket is dated six months back, the oldest date any line can have.
            l.transdate = DateSerial(dt1.Year, dt1.Month - 6, dt1.Day)
        End If

        ' The credit application is loaded or created only when at least one bank column may
        ' update, so customers without bank columns get no application.
        If UpdateValue("bank.name") OrElse UpdateValue("bank.branchcode") OrElse UpdateValue("bank.account.type") OrElse UpdateValue("bank.account.number") Then
            cust.CreditApplication.LoadOrCreate()
            With cust.CreditApplication.Other
                If UpdateValue("bank.name") Then .setBank(Common.C_Banks.forName(im("bank.name"), ddx))
                ' The branch lookup uses the `bankno` set just above, so the bank must be assigned
                ' before the branch.
                If UpdateValue("bank.branchcode") Then .setBankbranch(Common.C_Bankbranches.forNameBankno(.bankno, im("bank.branchcode"), im("bank.branchcode"), ddx))
                If UpdateValue("bank.account.type") Then .setBankaccounttype(Common.C_Bankaccountype.forName(im("bank.account.type"), ddx))
                If UpdateValue("bank.account.number") Then .bankacc = im("bank.account.number")
                cust.CreditApplication.Save(ddx)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Packs the current column choices and the GL account into one object so they can be stored
    ''' and later passed back to `SettingsFromD`.
    ''' </summary>
    Public Function SettingsToD() As SettingSeriaClass
        Dim s As New SettingSeriaClass
        s.mapping = Me.ColumnMapping
        s.OpeningBalancesGLAccNo = OpeningBalancesGLAccNo
        Return s
    End Function

    ''' <summary>
    ''' Restores the saved settings by key. Each mapping built in the constructor that has a saved
    ''' entry with the same key takes that entry's column index and Update flag. Saved keys that are
    ''' no longer defined are ignored, and new mappings keep their defaults. Labels and Required
    ''' flags always come from the constructor, so a changed configured label does not break the
    ''' restore.
    ''' </summary>
    Public Sub SettingsFromD(ByVal s As SettingSeriaClass)
        Me.OpeningBalancesGLAccNo = s.OpeningBalancesGLAccNo
        For Each c1 As ColumnImportMapping In Me.ColumnMapping
            For Each c2 As ColumnImportMapping In s.mapping
                If c1.Key = c2.Key Then
                    c1.ColumnIndex = c2.ColumnIndex
                    c1.Update = c2.Update
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The settings shape produced by `SettingsToD` and consumed by `SettingsFromD`.
    ''' </summary>
    Class SettingSeriaClass
        Property mapping As BindingList(Of ColumnImportMapping)
        Property OpeningBalancesGLAccNo As Integer?
    End Class

End Class
