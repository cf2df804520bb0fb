' Customer master record that builds on the generated base record with defaults for new customers,
' validation, and detail lists of addresses, contacts, images, conversations and service items,
' all keyed on custno. Money figures come from SQL over the dbdetail ledger. Balance and
' ToAllocate feed CalcCreditAvailable and the auto-allocation routines, and AutoAllocate chooses
' one routine by allocation_type. A PropertyChanged handler keeps loyalty-card, API-key and
' birthday fields in step as other fields change. Transport export and import identify a customer
' by its dbcode and carry its addresses, contacts and payment-term days along with it.
Imports System.ComponentModel
Imports melredor.DD.Customer
Imports melredor.Common
Imports AppCore
Imports melredor.Queries
Imports melredor.BrisavexBackend

Namespace Customer
''' <summary>
''' Most members need _ddx, which Init sets for a new record, and they return Nothing, an empty list
''' or zero when it is missing. Balance and BillingAddress are cached on the instance after their
''' first read.
''' </summary>
Public Class Dbmaster

    Inherits DD.Customer.Dbmaster
    Implements ITransportable, ITransportableDictionary, IHasDocImage, IHasDocImageHelperSupport

    Public Sub New()
        MyBase.New()

        Me.CreditApplication = New DbcrapplicationProp(Me)

        ' Each detail list is tied to this record through the custno column; Init calls NewMaster
        ' on all five lists when the customer is new.
        Me.AddressList = New MelreDorDetailBindingList(Of Dbmaster, Dbmasteraddress)("custno", Me, Nothing)
        Me.Conversations = New MelreDorDetailBindingList(Of Dbmaster, Dbconversations)("custno", Me, Nothing)
        Me.Contacts = New MelreDorDetailBindingList(Of Dbmaster, Dbcontactdetail)("custno", Me, Nothing)
        Me.CustomerImages = New MelreDorDetailBindingList(Of Dbmaster, Db_Image)("custno", Me, Nothing)
        Me.ServiceItems = New MelreDorDetailBindingList(Of Dbmaster, Db_Serviceitems)("custno", Me, Nothing)

    End Sub

    Public WithEvents ServiceItems As MelreDorDetailBindingList(Of Dbmaster, Db_Serviceitems)

    Public WithEvents CustomerImages As MelreDorDetailBindingList(Of Dbmaster, Db_Image)


    Public WithEvents AddressList As MelreDorDetailBindingList(Of Dbmaster, Dbmasteraddress)

    Public WithEvents Conversations As MelreDorDetailBindingList(Of Dbmaster, Dbconversations)

    Public WithEvents Contacts As MelreDorDetailBindingList(Of Dbmaster, Dbcontactdetail)

    ''' <summary>
    ''' Supplies the row that the Contacts binding list adds, so new contacts share this record's
    ''' context and are initialised before the grid sees them.
    ''' </summary>
    Private Sub Contacts_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles Contacts.AddingNew
        Dim x As New Dbcontactdetail
        x._ddx = Me._ddx
        x.Init()
        ' The first contact of a customer is flagged for accounts and quotes, so if it has an
        ' email address it shows up in both the billing and the non-billing contact lists below.
        If Me.Contacts.Count = 0 Then
            x.accounts = True
            x.receive_quote = True
        End If
        e.NewObject = x
    End Sub

    Public WithEvents CreditApplication As DbcrapplicationProp

    ''' <summary>
    ''' Cached result of the BillingAddress lookup, which may be Nothing when the customer has no
    ''' billing address.
    ''' </summary>
    Private _BillingAddress As Dbmasteraddress
    ''' <summary>
    ''' Separates "not looked up yet" from "looked up and none found", so a missing billing address
    ''' is not queried again on every read.
    ''' </summary>
    Private _BillingAddress_set As Boolean = False

    ''' <summary>
    ''' Finds a customer by code with a case-insensitive match; an empty or null code returns
    ''' Nothing before any query runs.
    ''' </summary>
    Public Shared Function forDbCode(ddx As MelreDorContext, dbcode As String) As Dbmaster
        If String.IsNullOrEmpty(dbcode) Then
            Return Nothing
        End If
        dbcode = dbcode.Trim()
        ' Trims and then cuts to 20 characters, the same length genDbCode aims to stay within, so
        ' an over-long input still matches the stored code.
        dbcode = Left(dbcode, 20)
        Dim dq As New MelreDorQuery(Of Dbmaster)(ddx)
        dq.addWhereStringInsensitive("dbcode", dbcode)
        dq.Run()
        ' Only an exact single hit counts; no rows, or several rows that differ only by case, both
        ' give Nothing.
        If (dq.List.Count = 1) Then
            Return dq.List(0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills a new customer's fields from the "customer.default.*" config keys and fixed starting
    ''' values. It must run before the record is shown or saved, because the detail lists are reset
    ''' here as well.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx
        Dim terms As Integer
        Dim pricingType As String
        Me.branchno = Nothing
        ' The branch stays Nothing unless the config flag (true by default) asks for the context's
        ' default branch.
        If ddx.Config.getConfigBool("customer.default.branch_active_emp", True) Then
            Me.branchno = ddx.DefaultBranchNo
        End If
        Me.aktief = ddx.Config.getConfigBool("customer.default.active", True)
        Me.dateaccopen = DateTime.Now
        Me.name = ""
        Me.interest = 24
        Me.setTaxsystem(ddx.DefaultTaxSystem)
        Me.pricelevel = 10
        Me.isautoreconcile = ddx.Config.getConfigBool("customer.default.autoreconcile", True)
        If (ddx.ActiveUser IsNot Nothing) Then
            Me.rep_empno = ddx.ActiveUser.empno
        End If
        ' For currency, sales-tax override and payment terms a config value of 0 means "no
        ' default", and the field is then left as the base record set it.
        If (ddx.Config.getConfigInt("customer.default.currency") <> 0) Then
            Me.currencyno = ddx.Config.getConfigInt("customer.default.currency")
        End If
        If (ddx.Config.getConfigInt("customer.default.salestaxoverrideno") <> 0) Then
            Me.salestaxoverrideno = ddx.Config.getConfigInt("customer.default.salestaxoverrideno")
        End If
        Me.creditlimit = ddx.Config.getConfigDecimal("customer.default.creditlimit")
        terms = ddx.Config.getConfigInt("customer.default.paymentterms")
        If (terms <> 0) Then
            Me.paymenttermsno = terms
        End If
        Me.allocation_type = ddx.Config.getConfigStr("customer.default.allocation_type", True)
        Me.email_invoice_automatically = ddx.Config.getConfigBool("customer.default.email_invoice_automatically", True)
        Me.email_receipt_automatically = ddx.Config.getConfigBool("customer.default.email_receipt_automatically", True)
        pricingType = ddx.Config.getConfigStr("customer.default.pricing_type", True)
        ' An empty configured pricing type falls back to PriceLevel; Dbmaster_AfterLoad applies
        ' the same fallback to loaded records.
        If String.IsNullOrEmpty(pricingType) Then
            Me.pricing_type = CustomerPricingTypes.PriceLevel
        Else
            Me.pricing_type = pricingType
        End If
        Me.openitem = ddx.Config.getConfigBool("customer.default.is_open_item", True)
        ' Puts each detail list into new-master mode, so that rows added later belong to this
        ' unsaved customer.
        Me.AddressList.NewMaster()
        Me.Contacts.NewMaster()
        Me.CustomerImages.NewMaster()
        Me.Conversations.NewMaster()
        Me.ServiceItems.NewMaster()
    End Sub

    ''' <summary>
    ''' Records stored without a pricing type read as PriceLevel once loaded, so the rest of the
    ''' code can expect a value there.
    ''' </summary>
    Private Sub Dbmaster_AfterLoad() Handles Me.AfterLoad
        If String.IsNullOrEmpty(Me.pricing_type) Then
            Me.pricing_type = CustomerPricingTypes.PriceLevel
        End If
    End Sub

    ''' <summary>
    ''' Returns the culture code of the linked language, or Nothing when no languageno is set.
    ''' </summary>
    Public Function getLanguage() As String
        Dim culture As String = Nothing
        If Me.languageno.HasValue Then
            Me.loadLanguage(False, False)
            culture = Me.Language.culturecode
        End If
        Return culture
    End Function

    ''' <summary>
    ''' Falls back to the current thread's UI culture when no language is set, or when the stored
    ''' culture code is not one that CultureInfo recognises.
    ''' </summary>
    Public Function getLanguageInfo() As System.Globalization.CultureInfo
        Dim ci As System.Globalization.CultureInfo
        If Not Me.languageno.HasValue Then
            ci = System.Threading.Thread.CurrentThread.CurrentUICulture
        Else
            Me.loadLanguage(False, False)
            Try
                ci = System.Globalization.CultureInfo.GetCultureInfo(Me.Language.culturecode)
            Catch ex As Exception
                ci = System.Threading.Thread.CurrentThread.CurrentUICulture
            End Try
        End If
        Return ci
    End Function

    ''' <summary>
    ''' True only when the credit application exists, has an account number, branch, account type
    ''' and bank set, and the linked branch's code is exactly six characters. Each failed check
    ''' returns False at once.
    ''' </summary>
    Public ReadOnly Property BankDetailsCorrect As Boolean
        Get
            Me.CreditApplication.Load(Me._ddx, False)
            Dim app As Dbcrapplication = Me.CreditApplication.Other
            If (app Is Nothing) Then
                Return False
            End If
            If String.IsNullOrEmpty(app.bankacc) Then
                Return False
            End If
            If Not app.bankbranchno.HasValue Then
                Return False
            End If
            If Not app.bankaccounttypeno.HasValue Then
                Return False
            End If
            If Not app.bankno.HasValue Then
                Return False
            End If
            app.loadBankbranch(False, False)
            ' A branch code of 5 or 7 characters makes the bank details count as incorrect.
            If (app.Bankbranch.branchcode.Length <> 6) Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Checks rules in a fixed order and stops at the first failure, so only one column error is
    ''' set per call. _error is filled only by the name, code and address checks.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()
        _error = ""
        If String.IsNullOrEmpty(Me.name) Then
            _error = "Name required"

            Me.SetColumnError("name", _error)
            Return False
        End If

        If String.IsNullOrEmpty(Me.dbcode) Then
            _error = "AccountNo/CustCode must be filled in"
            Me.SetColumnError("dbcode", _error)
            Return False
        End If
        ' The address rule applies only when the credit limit is above zero and the config flag
        ' (true by default) is on, and the address list is loaded just for this check.
        If (Me.creditlimit > 0) Then
            If Me._ddx.Config.getConfigBool("customer.creditlimit.requireaddress", True) Then
                Me.AddressList.Load(Nothing, False)
                If (Me.AddressList.Count = 0) Then
                    _error = "Need to supply an address when customer has credit limit"
                    Me.SetColumnError("", _error)
                    Return False
                End If
            End If

        End If

        ' A customer cannot pay its own account; CalcCreditAvailable also treats paidbyno equal to
        ' custno as "pays for itself".
        If (Me.paidbyno.HasValue AndAlso (Me.paidbyno = Me.custno)) Then
            Me.SetColumnError("paidbyno", "Paid By: can't be self")
            Return False
        End If

        Dim idrequired As Boolean = Me._ddx.Config.getConfigBool("customer.id.required", True)
        If (idrequired AndAlso String.IsNullOrEmpty(Me.identitynumber)) Then

            Me.SetColumnError("identitynumber", "ID Number Required")
            Return False
        End If
        ' An ID that is empty and not required passes; any other ID must be 13 digits and pass the
        ' Luhn check. An ID that is required and empty has already failed above.
        If Me._ddx.Config.getConfigBool("customer.id.valid_south_africa_check", True) Then
            If (idrequired = False AndAlso String.IsNullOrEmpty(Me.identitynumber)) Then
                'OK
            ElseIf Not Customer.Dbmaster.IsValidSouthAfricaIDNumber(Me.identitynumber) Then
                Me.SetColumnError("identitynumber", "ID Number not valid South African ID number")
                Return False
            End If
        End If

        If Me._ddx.Config.getConfigBool("customer.cellphone.required", True) Then
            ' The cellphone rule is checked only when contacts are already loaded, so a record
            ' whose contacts were never loaded passes this step.
            If (Me.Contacts.IsLoaded) Then
                Dim foundCell As Boolean = False
                For Each contact In Me.Contacts
                    If Utils.isValidCellphoneNumber(contact.cellno) Then
                        foundCell = True
                        Exit For
                    End If
                Next
                If Not foundCell Then
                    Me.SetColumnError("", "At least one contact with a cellphone number required")
                    Return False
                End If
            End If
        End If

        ' The discount rate is compared with the whole-number maximum from the config key
        ' "invoice.discount.max".
        If (Me.discountrate > Me._ddx.Config.getConfigInt("invoice.discount.max")) Then
            Me.SetColumnError("discountrate", "Discount more than maximum allowed Invoice discount")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Luhn check over an all-digit string whose last digit is the check digit. Any non-digit
    ''' character, spaces included, gives False. Strings of three digits or fewer also give False.
    ''' </summary>
    Public Shared Function VerifyLuhn(ByVal idno As String) As Boolean
        Dim digits As New List(Of Integer)
        Dim t As Integer
        For Each c In idno
            If Integer.TryParse(c, t) Then
                digits.Add(t)
            Else
                Return False
            End If
        Next
        Dim length = digits.Count
        If length <= 3 Then
            Return False
        End If

        Dim total = digits.Item(digits.Count - 1)


        ' Doubling starts on the index whose parity matches the length. For example, with
        ' 79927398713 (length 11, parity 1) digits 9,2,3,8,1 are doubled to 18→9, 4, 6, 16→7, 2.
        ' Adding 7,9,7,3 and the check digit 3 gives 70, which divides by 10, so the number is
        ' valid.
        Dim parity = length Mod 2

        For i = 0 To length - 2
            Dim digit = digits.Item(i)
            If i Mod 2 = parity Then
                digit *= 2
            End If
            ' A doubled digit above 9 has 9 taken off, which gives the same result as adding its
            ' two digits (16 → 7).
            If digit > 9 Then
                digit -= 9
            End If
            total += digit
        Next
        Return total Mod 10 = 0

    End Function

    ''' <summary>
    ''' Accepts only 13-character strings that pass VerifyLuhn; the embedded date is not checked
    ''' here.
    ''' </summary>
    Public Shared Function IsValidSouthAfricaIDNumber(ByVal idno As String) As Boolean
        If String.IsNullOrEmpty(idno) Then
            Return False
        End If
        If idno.Length <> 13 OrElse Not VerifyLuhn(idno) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads YYMMDD from the first six characters. It needs at least six digits, and New Date
    ''' throws when the month or day is out of range.
    ''' </summary>
    Public Shared Function ExtractBirthDateFromSouthAfricaIDNumber(ByVal idno As String) As Date

        Dim yr = Integer.Parse(idno.Substring(0, 2))
        Dim month = Integer.Parse(idno.Substring(2, 2))
        Dim dbm = Integer.Parse(idno.Substring(4, 2))

        ' Two-digit years below the current two-digit year go into the 2000s, and all others into
        ' the 1900s. With the current year at 30, prefix 15 gives 2015 and 45 gives 1945; prefix
        ' 30 itself gives 1930.
        Dim thisyear = Date.Today.Year Mod 100
        If yr < thisyear Then
            yr = 2000 + yr
        Else
            yr = 1900 + yr
        End If

        Return New Date(yr, month, dbm)

    End Function

    ''' <summary>
    ''' Looks up the first address of the billing address type for this custno and caches it. Later
    ''' changes to the addresses are not seen by this instance after the first read.
    ''' </summary>
    Public ReadOnly Property BillingAddress As Dbmasteraddress
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            If _BillingAddress_set Then
                Return _BillingAddress
            End If
            Dim x As Dbmasteraddress

            Dim dd As New MelreDorQuery(Of Dbmasteraddress)(Me._ddx)
            dd.AddWhere("Addresstypeno", Common.C_Addresstype.Billing(_ddx).addresstypeno)
            dd.AddWhere("custno", Me.custno)
            dd.Run()
            If (dd.List.Count = 0) Then
                x = Nothing

            Else
                x = dd.List(0)
            End If
            _BillingAddress = x
            _BillingAddress_set = True
            Return x
        End Get
    End Property

    ''' <summary>
    ''' Unlike BillingAddress, this runs a new query on every read and returns the first
    ''' delivery-type address found.
    ''' </summary>
    Public ReadOnly Property DeliveryAddress As Dbmasteraddress
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Dim dd As New MelreDorQuery(Of Dbmasteraddress)(Me._ddx)
            dd.AddWhere("Addresstypeno", Common.C_Addresstype.Delivery(_ddx).addresstypeno)
            dd.AddWhere("custno", Me.custno)
            dd.Run()
            If (dd.List.Count = 0) Then
                Return Nothing
            End If
            Return dd.List(0)
        End Get
    End Property

    ''' <summary>
    ''' Counts images whose tag equals Nothing, which VB string equality treats the same as an empty
    ''' tag.
    ''' </summary>
    Public Function ImageCount() As Integer
        Return ImageCountTag(Nothing)
    End Function

    Public ReadOnly Overridable Property HasScannedDtOrder As Boolean
        Get
            Return ImageCountTag("dtorder") > 0
        End Get
    End Property

    ''' <summary>
    ''' Loads all document images and counts those whose tag matches exactly, case included; a
    ''' Nothing tag also matches images with an empty tag.
    ''' </summary>
    Public Function ImageCountTag(tag As String) As Integer
        Dim imgA As New BindingList(Of Common.C_Document_Image)
        Dim imgA_tag As New BindingList(Of Common.C_Document_Image)

        imgA = Me.getDocImages

        For Each di In imgA
            If (di.tag = tag) Then
                imgA_tag.Add(di)
            End If
        Next

        Return imgA_tag.Count
    End Function

    ''' <summary>
    ''' Same filter as ImageCountTag, but returns the matching images instead of counting them.
    ''' </summary>
    Public Function getImagesByTag(tag As String) As BindingList(Of C_Document_Image)
        Dim imgA As New BindingList(Of Common.C_Document_Image)
        Dim imgA_tag As New BindingList(Of Common.C_Document_Image)

        imgA = Me.getDocImages

        For Each di In imgA
            If (di.tag = tag) Then
                imgA_tag.Add(di)
            End If
        Next

        Return imgA_tag
    End Function

    Public Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) _
        Implements IHasDocImage.getDocImages
        ' Loads the Db_Image detail rows first, so the helper converts the current stored images
        ' and not an unloaded list.
        Me.CustomerImages.Load(Nothing, False)


        Return DDimageSupport.getDocImagesHelper(Of Db_Image)(Me.CustomerImages)
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of Common.C_Document_Image)) _
        Implements IHasDocImage.saveDocImages

        ' Hands this record and its image list to the shared helper, which writes the given
        ' document images back through CustomerImages.
        DDimageSupport.saveDocImagesHelper(Of Db_Image, Dbmaster)(Me._ddx, dimgs, Me.CustomerImages, Me)

    End Sub

    ''' <summary>
    ''' Interface callback that wraps a document image in a new Db_Image already linked to this
    ''' customer.
    ''' </summary>
    Public Function NewImage(img As C_Document_Image) As Object _
       Implements IHasDocImageHelperSupport.NewImage


        Dim di As New Db_Image
        di.setDocimg(img)
        di.setCust(Me)
        Return di

    End Function

    ''' <summary>
    ''' Sets pipelineno from the newest-dated conversation that has a pipeline stage. Conversations
    ''' with no date or no stage are skipped. When none qualify, or there are no conversations,
    ''' pipelineno keeps its old value.
    ''' </summary>
    Public Sub UpdatePipeline()
        Dim LastOpen As Dbconversations = Nothing
        Dim LastOpenDate As Date = New Date(1980, 1, 1)
        Me.Conversations.Load(Nothing, False)
        If Me.Conversations.Count = 0 Then
            Return
        End If
        For Each conv In Me.Conversations
            If (conv.conversationdate Is Nothing) Then
                Continue For
            End If
            ' The comparison is strict, so of two conversations with the same date the earlier one
            ' in the list wins; dates on or before the starting floor date never count.
            Dim openconversation = (conv.conversationdate > LastOpenDate) AndAlso (conv.pipeline_stageno Is Nothing = False)
            If (openconversation) Then
                LastOpen = conv
                LastOpenDate = conv.conversationdate
            End If
        Next

        If (Not LastOpen Is Nothing) Then
            Me.pipelineno = LastOpen.pipeline_stageno
        End If
    End Sub


    ''' <summary>
    ''' Builds a unique code from the prefix plus the name with spaces removed and in upper case.
    ''' Nothing is built when there is no name or no context.
    ''' </summary>
    Public Overridable Sub genDbCode(Optional ByVal prefix As String = "")

        If String.IsNullOrEmpty(Me.name) Then
            Return
        End If
        If Me._ddx Is Nothing Then
            Return
        End If
        Dim c = prefix
        c = c & Me.name.Replace(" ", "").ToUpper
        ' Cutting to 18 characters leaves room for a numeric suffix while staying within 20
        ' characters up to suffix 99. For example, "Acme Trading" gives ACMETRADING.
        c = c.Substring(0, Math.Min(c.Length, 18))
        Dim y = 1
        Dim x = c
        Dim cnt As Long = CLng(Me._ddx.getSQLvalue("SELECT count(*) FROM DbMaster WHERE upper(DbCode)=upper(@dbc)", New With {.dbc = x}))
        ' Uniqueness is checked case-insensitively. Suffixes start at 2, so a taken ACMETRADING is
        ' tried as ACMETRADING2, then ACMETRADING3, until the count is zero.
        While (cnt > 0)
            y = y + 1
            x = c + y.ToString()
            cnt = CLng(Me._ddx.getSQLvalue("SELECT count(*) FROM DbMaster WHERE upper(DbCode)=upper(@dbc)", New With {.dbc = x}))
        End While

        Me.DbCode = x
        Return
    End Sub


    ''' <summary>
    ''' Contacts that have an email address and the accounts flag; gives Nothing, not an empty list,
    ''' when there is no context.
    ''' </summary>
    Public ReadOnly Property _Contacts_Email_Invoice As List(Of Dbcontactdetail)
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Dim contacta As New List(Of Dbcontactdetail)
            Me.Contacts.Load(Nothing, False)
            For Each C In Me.Contacts
                If (String.IsNullOrEmpty(C.emailaddress) = False) And (C.accounts = True) Then
                    contacta.Add(C)

                End If
            Next
            Return contacta
        End Get
    End Property


    ''' <summary>
    ''' First contact in list order with an email address and the accounts flag, which for most
    ''' customers is the contact created first.
    ''' </summary>
    Public Overridable ReadOnly Property BillingEmailContact As Dbcontactdetail
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Me.Contacts.Load(Nothing, False)
            For Each C In Me.Contacts
                If (String.IsNullOrEmpty(C.emailaddress) = False) And (C.accounts = True) Then
                    Return C
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Same filter as BillingContacts, but gives an empty list when there is no context, so callers
    ''' can loop over it without a null check.
    ''' </summary>
    Public Overridable ReadOnly Property BillingEmailContactsAll() As List(Of Dbcontactdetail)
        Get
            Dim contacta As New List(Of Dbcontactdetail)
            If (Me._ddx Is Nothing) Then
                Return contacta
            End If

            Me.Contacts.Load(Nothing, False)
            For Each C In Me.Contacts
                If (String.IsNullOrEmpty(C.emailaddress) = False) And (C.accounts = True) Then
                    contacta.Add(C)
                End If
            Next
            Return contacta
        End Get
    End Property

    ''' <summary>
    ''' First accounts contact that has a cell number and allows calls; uses the same filter as
    ''' AllSMSContacts.
    ''' </summary>
    Public Overridable ReadOnly Property BillingCellContact() As Dbcontactdetail
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Me.Contacts.Load(Nothing, False)
            For Each C In Me.Contacts
                If (String.IsNullOrEmpty(C.cellno) = False) And (C.allowcalls = True) And (C.accounts = True) Then
                    Return C
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public Overridable ReadOnly Property BillingContacts As List(Of Dbcontactdetail)
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Dim contacta As New List(Of Dbcontactdetail)
            Me.Contacts.Load(Nothing, False)
            For Each C In Me.Contacts
                If (String.IsNullOrEmpty(C.emailaddress) = False) And (C.accounts = True) Then
                    contacta.Add(C)

                End If
            Next
            Return contacta
        End Get
    End Property
    ''' <summary>
    ''' Contacts with an email address that accept quotes; a contact flagged for both accounts and
    ''' quotes appears here and in the billing lists.
    ''' </summary>
    Public Overridable ReadOnly Property NonBillingContacts As List(Of Dbcontactdetail)
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Dim contacta As New List(Of Dbcontactdetail)
            Me.Contacts.Load(Nothing, False)
            For Each C In Me.Contacts
                If (String.IsNullOrEmpty(C.emailaddress) = False) And (C.receive_quote = True) Then
                    contacta.Add(C)

                End If
            Next
            Return contacta
        End Get
    End Property

    ''' <summary>
    ''' First entry of NonBillingContacts, or Nothing when the list is empty.
    ''' </summary>
    Public Overridable ReadOnly Property NonBillingContact As Dbcontactdetail
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Dim l = Me.NonBillingContacts
            If (l.Count = 0) Then
                Return Nothing
            End If
            Return l(0)
        End Get
    End Property

    ''' <summary>
    ''' Every contact with an email address, whatever its flags; FirstEmailContact reads this list.
    ''' </summary>
    Private ReadOnly Property AllEmailContacts() As List(Of Dbcontactdetail)

        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Dim contacta As New List(Of Dbcontactdetail)
            Me.Contacts.Load(Nothing, False)
            For Each C In Me.Contacts
                If (String.IsNullOrEmpty(C.emailaddress) = False) Then
                    contacta.Add(C)

                End If
            Next
            Return contacta
        End Get
    End Property

    ''' <summary>
    ''' Turns the SMS contacts into lookup rows that carry the customer's name and code, so results
    ''' from many customers can be listed together.
    ''' </summary>
    Public Function AllSMSContactsAs_customer_contact_lookup() As List(Of customer_contact_lookup)
        Dim res As New List(Of customer_contact_lookup)
        Dim l = Me.AllSMSContacts()
        For Each itm In l
            Dim x As New customer_contact_lookup()
            x.customer_name = Me.name
            x.contact_name = itm.name
            x.emailaddress = itm.emailaddress
            x.cellno = itm.cellno
            x.name_ext = Me.name
            x.dbcode = Me.dbcode
            x.name = itm.name

            ' Both permission flags are set to True without reading the contact, since
            ' AllSMSContacts has already required allowcalls.
            x.allowcalls = True
            x.allowemail = True
            x.custno = Me.custno
            res.Add(x)
        Next
        Return res
    End Function
    ''' <summary>
    ''' Accounts contacts with a cell number that allow calls; returns an empty list when there is
    ''' no context.
    ''' </summary>
    Public Function AllSMSContacts() As List(Of Dbcontactdetail)
        Dim contacta As New List(Of Dbcontactdetail)
        If (Me._ddx Is Nothing) Then
            Return contacta
        End If

        Me.Contacts.Load(Nothing, False)
        For Each C In Me.Contacts
            If (String.IsNullOrEmpty(C.cellno) = False) And (C.allowcalls = True) And (C.accounts = True) Then
                contacta.Add(C)
            End If
        Next
        Return contacta
    End Function

    Public ReadOnly Property FirstEmailContact As Dbcontactdetail
        Get
            If (Me._ddx Is Nothing) Then
                Return Nothing
            End If
            Dim l = Me.AllEmailContacts()
            If (l.Count = 0) Then
                Return Nothing
            End If
            Return l(0)
        End Get
    End Property

    ''' <summary>
    ''' A record with no code, or with custno 0, counts as empty; unsaved records still have custno
    ''' 0.
    ''' </summary>
    Public Function isEmpty() As Boolean
        If (String.IsNullOrEmpty(dbcode)) Then
            Return True
        End If
        If (Me.custno = 0) Then
            Return True
        End If
        Return False
    End Function

    Public Overridable ReadOnly Property CreditAvailable As Decimal
        Get
            Return CalcCreditAvailable(Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Credit left for a new sales order. Start from the limit minus the balance, take off deposits
    ''' held on other sales orders, and, when the config flag is on, take off those orders' totals
    ''' too. With a limit of 10000, a balance of 4000, deposits of 500 and other orders of 2000, the
    ''' result is 3500.
    ''' </summary>
    Public Function CalcCreditAvailable(Optional salesorderno As Int64? = Nothing) As Decimal
        Dim res = New Decimal(0)
        ' A customer paid for by another account gets the smaller of its own limit headroom and
        ' the payer's CreditAvailable. The payer's figure is worked out by the payer's own rules,
        ' so it can follow a chain of payers.
        If (Not Me.paidbyno Is Nothing) AndAlso (Me.paidbyno <> Me.custno) Then

            If (Not (Me._ddx Is Nothing)) Then
                Me.loadPaidby(False, False)
                res = Math.Min(Me.CreditAvailablePaidBy(), Me.Paidby.CreditAvailable)
            End If

        Else
            res = Me.creditlimit - Me.Balance
        End If

        ' salesorderno is passed to both sales-order totals; Nothing is what the CreditAvailable
        ' property passes.
        res = res - Quote.Qu_Sales_Order.DepositsHeldOtherSalesOrders(Me._ddx, Me.custno, salesorderno)

        If (Me._ddx.Config.getConfigBool("salesorder.check_customer_creditlimit", True)) Then
            res = res - Quote.Qu_Sales_Order.TotalAmountOtherSalesOrders(Me._ddx, Me.custno, salesorderno)
        End If

        Return res

    End Function

    ''' <summary>
    ''' Credit limit minus the outstanding part (debit minus allocations) of this customer's invoice
    ''' rows in the ledger; no rows counts as 0.
    ''' </summary>
    Public Function CreditAvailablePaidBy() As Decimal
        If (Me._ddx Is Nothing) Then
            Return Decimal.Zero
        End If
        ' The join on DOCREFNO = invoiceno with MODULE 'INV' picks ledger lines whose invoice
        ' belongs to this customer.
        Dim sqlx = <sql>select sum(debit-ALLOCATIONS) from DBDETAIL
    inner join INV_INVOICE on DBDETAIL.DOCREFNO = inv_invoice.invoiceno
    where DBDETAIL.MODULE = 'INV' AND inv_invoice.CUSTNO = @custno</sql>.Value
        Dim balance = AppCore.Utils.coalesceDecimal(Me._ddx.getSQLvalueDecimal(sqlx, New With {.custno = Me.custno}), 0)
        Return Me.creditlimit - balance

    End Function


    ''' <summary>
    ''' Filled on the first read of Balance and kept until ClearCache is called, so ledger changes
    ''' made after that read are not seen.
    ''' </summary>
    Private _balance As Decimal? = Nothing 'Cache balance between calls, reduce hit to DB
    Public Sub ClearCache()
        _balance = Nothing
    End Sub
    Public Overridable ReadOnly Property Balance As Decimal
        Get
            If (Not _balance Is Nothing) Then
                Return _balance
            End If
            _balance = Me.CalcBalance(Me._ddx)
            Return _balance
        End Get
    End Property

    ''' <summary>
    ''' Sum of debit minus credit over all of this customer's ledger lines; no lines, or no context,
    ''' gives zero.
    ''' </summary>
    Public Function CalcBalance(ddx As MelreDorContext) As Decimal
        If (ddx Is Nothing) Then
            Return Decimal.Zero
        End If
        Dim balance = ddx.getSQLvalueDecimal("SELECT sum(DEBIT-credit) FROM dbdetail WHERE custno = @custno", New With {.custno = Me.custno})
        If (balance Is Nothing) Then
            Return Decimal.Zero
        End If
        Return balance
    End Function

    Public Function BalanceAtDate(ddx As MelreDorContext, endDate As Date) As Decimal
        ' Same sum, limited to lines dated on or before endDate. A Nothing ddx falls back to the
        ' record's own context.
        Dim balance = If(ddx, Me._ddx).getSQLvalueDecimal("SELECT sum(DEBIT-credit) FROM dbdetail WHERE custno = @custno and dbdate <= @datum", New With {.custno = Me.custno, .datum = endDate})
        If (balance Is Nothing) Then
            Return Decimal.Zero
        End If
        Return balance
    End Function


    ''' <summary>
    ''' Unallocated credit: credit minus allocations summed over the ledger, optionally up to and
    ''' including AtDate. No rows gives 0 through GetValueOrDefault.
    ''' </summary>
    Public Shared Function CalcAllocationBalance(ddx As MelreDorContext, custno As Integer, Optional AtDate As Date? = Nothing) As Decimal
        Dim strSQL As String = "SELECT sum(credit-allocations) FROM dbdetail WHERE custno = @custno"
        Dim value As Decimal?
        If (AtDate.HasValue) Then
            strSQL = strSQL & " AND dbdate <= @datum"
            value = ddx.getSQLvalueDecimal(strSQL, New With {.custno = custno, .datum = AtDate.Value})
        Else
            value = ddx.getSQLvalueDecimal(strSQL, New With {.custno = custno})
        End If
        Return value.GetValueOrDefault()
    End Function


    ''' <summary>
    ''' Total unallocated credit right now; the allocation routines read it once at the start as the
    ''' amount to spread over debits.
    ''' </summary>
    Public Overridable ReadOnly Property ToAllocate As Decimal
        Get
            If (Me._ddx Is Nothing) Then
                Return Decimal.Zero
            End If
            Return CalcAllocationBalance(Me._ddx, Me.custno, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Tracks one credit ledger line while it is consumed: how much of it is still free, and which
    ''' debits took a share.
    ''' </summary>
    Private Class CreditBucket

        Public CreditLeft As Decimal
        Public Detail As Dbdetail
        ''' <summary>
        ''' Entries look like "A:module#docrefno" and become the credit line's allocation note.
        ''' </summary>
        Public DebitNotes As New List(Of String) 'debits alloc to this bucket
    End Class
    ''' <summary>
    ''' Runs the allocation only for customers flagged for automatic reconciliation.
    ''' </summary>
    Public Sub AutoAllocateIfShould(ddx As MelreDorContext)
        If (Me.isautoreconcile) Then
            Me.AutoAllocate(ddx)
        End If
    End Sub

    ''' <summary>
    ''' First-in first-out allocation. Credit lines, oldest first, are taken as buckets until their
    ''' total covers ToAllocate; then each outstanding debit, oldest first, draws from the oldest
    ''' bucket that has credit left. All saves happen between BeginSave and EndSave.
    ''' </summary>
    Private Sub AutoAllocate_ByBucket(ddx As MelreDorContext)
        ddx.BeginSave(False, False, Nothing, Nothing)
        Dim toalloc = Me.ToAllocate
        Dim toallocX = toalloc
        Dim marker As String = "Auto " & Date.Now.Date.ToString("yyyy/MM/dd")

        Dim alloclist = New List(Of CreditBucket)

        'BUILD CREDIT BUCKET LIST

        Dim dq = New MelreDorQuery(Of Dbdetail)(Me._ddx)
        dq.AddWhere("custno", Me.custno)
        dq.AddCustomWhere("credit > 0")
        dq.AddOrderBy("dbdate ASC,auditno asc")
        dq.Run()

        ' A line is added while the running remainder is still positive, so the last bucket can
        ' hold more than the remainder.
        For Each y In dq.List
            If (toallocX > Decimal.Zero) Then
                Dim x = New CreditBucket
                x.CreditLeft = y.credit
                x.Detail = y
                toallocX -= y.credit
                alloclist.Add(x)
            End If
        Next

        ' alloclist2 is the working queue that empties as buckets run out; alloclist keeps every
        ' bucket so its notes can be written at the end.
        Dim alloclist2 = New List(Of CreditBucket)(alloclist)

        dq = New MelreDorQuery(Of Dbdetail)(Me._ddx)
        dq.AddWhere("custno", Me.custno)
        dq.AddCustomWhere("allocations < debit")
        dq.AddCustomWhere("debit > 0")
        dq.AddOrderBy("dbdate ASC,auditno asc")

        dq.Run()
        toallocX = toalloc

        For Each x In dq.List
            x.SuspendPropertyChangeEvent()
            If (x.allocations < x.debit And x.debit > 0) Then
                Dim newnote_array = New List(Of String)

                If (Not String.IsNullOrWhiteSpace(x.allocationnote)) Then
                    newnote_array.Add(x.allocationnote)
                End If

                Dim newallocationleft = x.debit - x.allocations

                ' For example, buckets of 100 and 50 against a debit of 120: 100 is taken and the
                ' first bucket removed, then 20 from the second, which keeps 30 for the next
                ' debit.
                While (alloclist2.Count > 0 And newallocationleft > Decimal.Zero)
                    Dim head = alloclist2(0)
                    Dim consumed = Math.Min(newallocationleft, head.CreditLeft)
                    x.allocations += consumed
                    newnote_array.Add(String.Format("A:{0}#{1}", head.Detail.module_, head.Detail.docrefno))
                    ' Each transfer is noted on both sides: the debit records the credit's module
                    ' and document, and the bucket records the debit's.
                    head.DebitNotes.Add(String.Format("A:{0}#{1}", x.module_, x.docrefno))

                    head.CreditLeft -= consumed
                    If (head.CreditLeft = Decimal.Zero) Then
                        alloclist2.Remove(head)
                    End If
                    newallocationleft = x.debit - x.allocations
                End While

                x.allocationnote = String.Join(",", newnote_array.ToArray())
                ddx.Save(x)
            End If
        Next


        'Fix the credits
        For Each y In alloclist
            ' Any note the credit line already had is kept at the front, then the debits that drew
            ' on it are added, joined by commas.
            If (Not String.IsNullOrWhiteSpace(y.Detail.allocationnote)) Then
                y.DebitNotes.Insert(0, y.Detail.allocationnote)
            End If
            y.Detail.allocationnote = String.Join(",", y.DebitNotes.ToArray())
            ddx.Save(y.Detail)
        Next

        ddx.EndSave(False)
    End Sub

    ''' <summary>
    ''' Spreads ToAllocate over outstanding debit lines, oldest first, then marks recent credit
    ''' lines with a dated "Auto" note. Only the debit lines' allocations change; credit lines get
    ''' only a note.
    ''' </summary>
    Private Sub AutoAllocate_Version1(ddx As MelreDorContext)

        ddx.BeginSave(False, False, Nothing, Nothing)
        Dim toalloc = Me.ToAllocate
        Dim toallocX = toalloc
        Dim marker As String = "Auto " & Date.Now.Date.ToString("yyyy/MM/dd")
        Dim dq = New MelreDorQuery(Of Dbdetail)(ddx)
        dq.AddWhere("custno", Me.custno)
        dq.AddCustomWhere("allocations < debit")
        dq.AddCustomWhere("debit > 0")
        dq.AddOrderBy("dbdate ASC,auditno asc")
        dq.Run()
        For Each x In dq.List

            x.SuspendPropertyChangeEvent()
            ' Once the amount to allocate reaches zero, no later debit line is changed or saved.
            If (x.allocations < x.debit And toallocX > Decimal.Zero And x.debit > 0) Then
                Dim prev_allocated = x.allocations
                ' The new allocation is capped at the debit. With 150 to allocate, a debit of 100
                ' becomes fully allocated and leaves 50; a next debit of 80 with 20 already
                ' allocated goes to min(80, 70) = 70 and leaves 0.
                x.allocations = Math.Min(x.debit, toallocX + x.allocations)
                If String.IsNullOrWhiteSpace(x.allocationnote) Then
                    x.allocationnote = marker
                Else
                    x.allocationnote &= " (" & marker & ")"
                End If
                toallocX -= Math.Max(Decimal.Zero, x.allocations - prev_allocated)
                ddx.Save(x)
            End If
        Next
        ' Turns the remainder into the amount actually allocated in the debit pass, which sets how
        ' many credit lines get a note.
        toallocX = toalloc - toallocX
        'Rebuild notes
        dq = New MelreDorQuery(Of Dbdetail)(ddx)
        dq.AddWhere("custno", Me.custno)
        dq.AddCustomWhere("credit > 0")
        ' Credits are walked newest first and noted until their credit total covers the allocated
        ' amount, so the last one noted may be only partly used.
        dq.AddOrderBy("dbdate DESC,auditno DESC")
        dq.Run()
        For Each x In dq.List
            If (toallocX > Decimal.Zero) Then
                If String.IsNullOrWhiteSpace(x.allocationnote) Then
                    x.allocationnote = marker
                Else
                    x.allocationnote &= " (" & marker & ")"
                End If
                ddx.Save(x)
                toallocX -= x.credit
            End If
        Next
        ddx.EndSave(False)
    End Sub

    ''' <summary>
    ''' The linked routine is used only when allocation_type is Linked; any other value, including
    ''' empty, uses the plain version.
    ''' </summary>
    Public Sub AutoAllocate(ddx As MelreDorContext)
        If (Me.allocation_type = CustomerAllocationTypes.Linked) Then
            Me.AutoAllocateLinked_Version1(ddx)
        Else
            Me.AutoAllocate_Version1(ddx)
        End If
    End Sub

    ''' <summary>
    ''' Retrieving, allocating and saving the linked allocation all happen inside one
    ''' BeginSave/EndSave bracket on the given context.
    ''' </summary>
    Private Sub AutoAllocateLinked_Version1(ddx As MelreDorContext)
        Dim x = New LinkedAllocation(Me.custno)
        ddx.BeginSave(False, False, Nothing, Nothing)
        x.Retrieve(ddx)
        x.AutoAllocate(ddx)
        x.Save(ddx)
        ddx.EndSave(False)
    End Sub

    ''' <summary>
    ''' Stamps edit time and user on each modified save.
    ''' </summary>
    Private Sub Dbmaster_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        Me.edit_date = DateTime.Now

        ' When there is no active user the error is swallowed, and edit_userno keeps its previous
        ' value.
        Try
            Me.edit_userno = Me._ddx.ActiveUserNo
        Catch ex As Exception
            'no ACive User
        End Try

    End Sub

    ''' <summary>
    ''' Exposes the month of custom_date_1 on its own; reading gives Nothing when the date is empty.
    ''' </summary>
    Public Property _Custom_Date_1_Month As Int32?
        Get
            If (Me.custom_date_1 Is Nothing) Then
                Return Nothing
            End If
            Return Me.custom_date_1.Value.Month
        End Get
        Set(value As Int32?)
            ' Setting needs custom_date_1 and value to be present and keeps the year and day, so
            ' day 31 with month 4 throws an ArgumentOutOfRangeException.
            Me.custom_date_1 = New DateTime(Me.custom_date_1.Value.Year, value, Me.custom_date_1.Value.Day)
        End Set
    End Property

    Public Property _Custom_Date_1_Year As Int32?
        Get
            If (Me.custom_date_1 Is Nothing) Then
                Return Nothing
            End If
            Return Me.custom_date_1.Value.Year
        End Get
        Set(value As Int32?)
            ' Same rule for the year: the month and day are kept, so 29 February moved to a
            ' non-leap year throws.
            Me.custom_date_1 = New DateTime(value, Me.custom_date_1.Value.Month, Me.custom_date_1.Value.Day)
        End Set
    End Property

    ''' <summary>
    ''' Sets loyaltycard_points from the sum of this customer's loyalty-card detail points.
    ''' </summary>
    Public Sub UpdateLoyaltyPoints(ddx As MelreDorContext)

        Dim x As Decimal = ddx.getSQLvalueDecimal(<sql>SELECT
      coalesce(Sum(DB_LOYALTYCARD_DETAIL.POINTS),0)
    FROM
      DB_LOYALTYCARD_DETAIL
    WHERE
      DB_LOYALTYCARD_DETAIL.CUSTOMERNO = @custno</sql>.Value, New With {.custno = Me.custno})

        ' Fractions are dropped and negative totals are stored as 0, so 12.7 becomes 12 and -3
        ' becomes 0.
        x = Math.Floor(x)

        If (x < 0) Then
            x = CDec(0)
        End If

        Me.loyaltycard_points = x

    End Sub


    ''' <summary>
    ''' Moves a card holder up to the card type with the highest invoice-count threshold the
    ''' customer's invoice count has reached. Types with threshold 0 take no part, and a card is
    ''' never moved down to a lower threshold. Customers without a card are left alone.
    ''' </summary>
    Public Sub UpdateLoyaltyCardByThreshold(ddx As MelreDorContext)
        If Me.loyaltycard_typeno Is Nothing Then Exit Sub
        ' The invoice count covers every invoice row for the customer; a null result counts as 0.
        Dim invcount As Integer = ddx.getSQLvalueInt("select count(*) from INV_INVOICE where custno = @custno", New With {.custno = Me.custno}).GetValueOrDefault(0)
        Dim current As Integer = 0
        Dim best As Db_Loyaltycard_Type = Nothing
        For Each t In ddx.All(Of Db_Loyaltycard_Type)
            ' If the current type is not in the list, current stays 0 and any threshold already
            ' reached upgrades the card.
            If t.loyaltycard_typeno = Me.loyaltycard_typeno Then current = t.threshold_invoicecount
            If t.threshold_invoicecount > 0 AndAlso t.threshold_invoicecount <= invcount AndAlso
                (best Is Nothing OrElse t.threshold_invoicecount > best.threshold_invoicecount) Then best = t
        Next
        ' With thresholds 5, 10 and 20, a current threshold of 5 and 12 invoices, the type at 10
        ' is chosen. Among equal thresholds the first one seen is kept.
        If best IsNot Nothing AndAlso best.threshold_invoicecount > current Then
            Me.loyaltycard_typeno = best.loyaltycard_typeno
        End If
    End Sub

    ''' <summary>
    ''' Expiry is the first day of the month after today's month, a year from now; for example the
    ''' 15th of month 3 gives the 1st of month 4 in the next year.
    ''' </summary>
    Public Sub setLoyaltyCardExpiry1Year()
        Dim x = Date.Today.AddYears(1)

        x = x.AddMonths(1)
        x = Utils.DateFirstDayOfMonth(x)
        Me.loyaltycard_expiry = x

    End Sub

    ''' <summary>
    ''' Runs after each property change. Fills dependent fields only when they are empty, so values
    ''' set by hand are not overwritten.
    ''' </summary>
    Private Sub Dbmaster_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        'Create a loyalty card number automatically if the loyaly card was changed
        If (e.PropertyName = "loyaltycard_typeno") Then
            ' A new loyalty card type gets custno as its card number when no number exists yet.
            If (Me.loyaltycard_number Is Nothing) Then
                Me.loyaltycard_number = Me.custno.ToString()
            End If
        End If

        ' Runs for any property name, so a customer with no expiry gets one on its first property
        ' change.
        If (Me.loyaltycard_expiry Is Nothing) Then
            Me.setLoyaltyCardExpiry1Year()
        End If

        If (e.PropertyName = "brisavex_enable") Then
            ' Turning on brisavex_enable generates an API key once; an existing key is kept.
            If String.IsNullOrEmpty(Me.brisavex_apikey) Then
                Me.brisavex_apikey = Utils.UUID()
            End If
        End If

        If (e.PropertyName = "identitynumber") Then
            ' The birthday is filled from a valid ID only when day and month are not both already
            ' set; the empty branch leaves a stored birthday as it is.
            If ((Me.birthday_day > 0 And Me.birthday_month > 0)) Then
            ElseIf (IsValidSouthAfricaIDNumber(Me.identitynumber)) Then
                Dim x = ExtractBirthDateFromSouthAfricaIDNumber(Me.identitynumber)
                Me.birthday_day = x.Day
                Me.birthday_month = x.Month
            End If
        End If
    End Sub

    'Adjust EndDate (ds) if required
    Public Shared Function DefaultStatementDateToday(ddx As MelreDorContext) As Date
        Return DefaultStatementDate(ddx, Date.Today)
    End Function

    ''' <summary>
    ''' Statement date in the month of ds on the configured day; a day of 0 or below means the 1st.
    ''' </summary>
    Public Shared Function DefaultStatementDate(ddx As MelreDorContext, ds As Date) As Date
        Dim sDate As Date
        Dim day = ddx.Config.getConfigInt("customer.statement.day")
        If (day <= 0) Then
            day = 1
        End If
        ' DateSerial rolls an over-large day into the next month, so the check below replaces it
        ' with the month's last day. Day 31 in a 30-day month gives the 30th.
        sDate = DateSerial(ds.Year, ds.Month, day)

        Dim last = Utils.DateLastDayOfMonth(ds)
        If (day > last.Day) Then
            sDate = last
        End If
        Return sDate
    End Function

    ''' <summary>
    ''' Start of the ageing period that ends on datum, chosen by the age-analysis method in config;
    ''' the local enddate holds that start.
    ''' </summary>
    Public Shared Function DefaultStatementDateStart(ddx As MelreDorContext, datum As Date) As Date

        Dim enddate As Date
        Dim t = ddx.Config.getConfigStr("customer.ageanalysis.method", True)
        If (t = "days") Then
            ' DateSerial rolls a negative day back into earlier months, so this is 30 days before
            ' datum.
            enddate = DateSerial(datum.Year, datum.Month, datum.Day - 30)
        ElseIf (t = "month") Then
            'if start = end then take from 1st of month
            enddate = (DateSerial(datum.Year, datum.Month - 1, datum.Day + 1))
            ' Normally this is the day after the same date last month (the 15th gives last month's
            ' 16th). When that rolls over into datum's month, as it does from the 31st after a
            ' shorter month, the 1st of datum's month is used.
            If enddate.Month = datum.Month Then
                enddate = (DateSerial(datum.Year, datum.Month, 1))
            End If
        ElseIf (t = "month_calendar") Then
            ' Calendar ageing always starts on the 1st of datum's month.
            enddate = (DateSerial(datum.Year, datum.Month, 1))
        Else
            ' Any other or missing method setting throws, so callers need the config key set.
            Throw New Exception("Unknown AgeAnalysisType")
        End If
        Return enddate
    End Function

    ''' <summary>
    ''' Without a context the handler leaves NewObject unset; otherwise new conversations come
    ''' already initialised with this record's context.
    ''' </summary>
    Private Sub Conversations_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles Conversations.AddingNew
        If (Me._ddx Is Nothing) Then
            Return
        End If
        Dim x As New Dbconversations
        x.Init(Me._ddx)
        e.NewObject = x
    End Sub

    ''' <summary>
    ''' Client ID from the application's license object for this custno; it needs a context.
    ''' </summary>
    Public ReadOnly Property LicenseClientID As String
        Get
            Return Me._ddx.Application.siLicense.ClientIDV2FromClientNo(Me.custno)
        End Get
    End Property

    ''' <summary>
    ''' Transport identity is the code in lower case and trimmed; GetLocalIDByTransportID matches it
    ''' case-insensitively through forDbCode.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return Me.dbcode.ToLowerInvariant().Trim()
    End Function

    ''' <summary>
    ''' Maps a transported code back to the local custno, or Nothing when no single customer has
    ''' that code.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim d = Dbmaster.forDbCode(ddx, id)
        If (d Is Nothing) Then
            Return Nothing
        End If
        Return d.custno

    End Function

    ''' <summary>
    ''' Adds the base field dictionary, then the keys "[address]" and "[contacts]" holding one
    ''' dictionary per detail row, and "[terms.days]".
    ''' </summary>
    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim d As Dictionary(Of String, Object)
        d = DDbase.TransportDictionary(Of Dbmaster)(Me)

        Dim addresses = New List(Of Dictionary(Of String, Object))()
        Me.AddressList.Load(Nothing, False)
        For Each itm In Me.AddressList
            addresses.Add(itm.GetTransportableDictionary())
        Next
        d.Item("[address]") = addresses

        Dim contacts = New List(Of Dictionary(Of String, Object))()
        Me.Contacts.Load(Nothing, False)
        For Each itm In Me.Contacts
            contacts.Add(itm.GetTransportableDictionary())
        Next
        d.Item("[contacts]") = contacts

        'Bunch of placeholders...
        If (Not Me.paymenttermsno Is Nothing) Then
            ' Exports the payment-term days and not the term number, since numbers differ between
            ' databases; with no terms set, 30 is sent.
            d.Item("[terms.days]") = Me.Paymentterms.paidwithindays
        Else
            d.Item("[terms.days]") = 30
        End If
        Return d

    End Function

    ''' <summary>
    ''' Import must run on a record with _ddx set. The master is saved first, so the custno-keyed
    ''' detail lists have the saved record to attach to when they are saved.
    ''' </summary>
    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        DDbase.BaseLoadFromTransportableDictionary(Of Dbmaster)(Me, d)
        Me._ddx.Save(Me)
        Dim address As Dbmasteraddress
        Me.AddressList.NewMaster()
        ' NewMaster resets the list so each imported address is added as a new row of this
        ' customer.
        For Each itm As Dictionary(Of String, Object) In d.Item("[address]")
            address = New Dbmasteraddress
            address._ddx = Me._ddx
            address.LoadFromTransportableDictionary(itm)
            Me.AddressList.Add(address)
        Next
        Me.AddressList.Save(Me._ddx)
        Dim con As Dbcontactdetail
        Me.Contacts.NewMaster()
        For Each itm As Dictionary(Of String, Object) In d.Item("[contacts]")
            con = New Dbcontactdetail
            con._ddx = Me._ddx
            con.LoadFromTransportableDictionary(itm)
            Me.Contacts.Add(con)
        Next
        Me.Contacts.Save(Me._ddx)

        ' Payment terms are matched back by their day count, the reverse of the export above.
        Me.paymenttermsno = Dbpaymentterms.forDays(Me._ddx, CInt(d.Item("[terms.days]"))).paymenttermsno

    End Sub

    ''' <summary>
    ''' Uses today's age analysis and reports over terms when money sits in an ageing bucket beyond
    ''' the customer's term days.
    ''' </summary>
    Public Function IsOverTerms(ddx As MelreDorContext) As Boolean
        Dim c = Customer.DbMasterExtended.AgeAnalysis(ddx, Me.custno, Date.Today, Nothing, True)
        Dim overterms As Boolean = False

        ' The checks run in sequence and any one can set the flag; none clears it.
        If (c.terms_days <= 180 And c.b_180 > Decimal.Zero) Then
            overterms = True
        End If
        If (c.terms_days <= 150 And c.b_180 > Decimal.Zero) Then
            overterms = True
        End If
        If (c.terms_days <= 120 And c.b_150 > Decimal.Zero) Then
            overterms = True
        End If
        If (c.terms_days <= 90 And c.b_120 > Decimal.Zero) Then
            overterms = True
        End If
        If (c.terms_days <= 60 And c.b_90 > Decimal.Zero) Then
            overterms = True
        End If
        If (c.terms_days <= 30 And c.b_60 > Decimal.Zero) Then
            overterms = True
        End If
        ' This check is strict, so 30-day terms with money only in b_30 are not over terms, while
        ' 14-day terms are.
        If (c.terms_days < 30 And c.b_30 > Decimal.Zero) Then
            overterms = True
        End If
        Return overterms
    End Function

End Class
End Namespace
