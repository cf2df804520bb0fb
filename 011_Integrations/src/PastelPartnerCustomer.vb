' Imports customer master records, delivery addresses and contacts from two Pastel record types,
' "ACCMASD" and "ACCDELIV", into Customer tables. Run loads last year's and this year's accounting
' periods. It then passes each ACCMASD record to ImportCustomer and each ACCDELIV record to
' ImportDelContact through DeliverP, in that order, because delivery records attach only to
' customers the first pass has already mapped. ImportCustomer saves each new customer, maps its
' Pastel code to the new custno, and can post its period balances as lines of journals that every
' customer shares per date in _Cjournals. Run saves those journals only after both passes, then
' publishes each customer's balance total as CustomerTotals.
Imports Microsoft.VisualBasic.FileIO
Imports melredor
Imports AppCore

Partial Public Class PastelPartnerCustomer
    Inherits PastelPartnerBase

    Public Overrides Property Name As String = "Customer"

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Turns one ACCMASD record into a customer with a billing address, optional balance journal
    ''' lines and an entry in CTotals. FillStruct copies the record's values from bits into an
    ''' ACCMASD before anything is read.
    ''' </summary>
    Private Sub ImportCustomer(ByVal ddx As MelreDorContext, ByRef bits As String())
        Dim custrec As New ACCMASD
        PastelPartner.FillStruct(bits, custrec)

        ' A customer code that is already mapped to a local customer is skipped entirely, so a
        ' rerun does not create the customer again or add its balance lines and total a second
        ' time.
        If hasLocalID(Of Customer.Dbmaster)(custrec.CustomerCode) Then
            Return
        End If

        ' dbcode, name, idnumber,groupno,paymenttermsno,discountrate,aktief,openitem,pricelevel,dateaccopen, telephone,cellphone, salestaxoverrideno, !!,creditlimit, vatregistration

        Dim cust As New Customer.Dbmaster
        cust.Init(ddx)
        cust.dbcode = custrec.CustomerCode
        cust.name = custrec.CustomerDesc

        ' Categories 1, 2 and 3 pick a customer group by name; 0 and any other value leave groupno
        ' as Init set it.
        If custrec.Category = "0" Then
            ' capture nothing
        ElseIf custrec.Category = "1" Then
            cust.groupno = Customer.Dbgroups.forName(ddx, "End-User", Nothing).groupno
        ElseIf custrec.Category = "2" Then
            cust.groupno = Customer.Dbgroups.forName(ddx, "Dealer", Nothing).groupno
        ElseIf custrec.Category = "3" Then
            cust.groupno = Customer.Dbgroups.forName(ddx, "Distributor", Nothing).groupno
        End If
        ' Pastel holds payment terms as a number of days, so the local payment terms record is
        ' found by that day count.
        cust.paymenttermsno = Customer.Dbpaymentterms.forDays(ddx, custrec.PaymentTerms).paymenttermsno

        ' Pastel stores the discount as a whole percentage, so a discount of 15 becomes a rate of
        ' 0.15.
        cust.discountrate = custrec.Discount / 100

        cust.aktief = Not custrec.Blocked

        cust.openitem = custrec.OpenItem

        ' The price regime is inverted into a price level: regime 1 gives level 10, and regime 10
        ' gives level 1.
        cust.pricelevel = 11 - custrec.PriceRegime

        cust.dateaccopen = custrec.CreateDate

        cust.creditlimit = custrec.CreditLimit

        cust.vatregistration = custrec.ExemptRef
        ' Only an overridden tax code of 2 or 11 sets the zero-rated exported-goods VAT override;
        ' any other code leaves salestaxoverrideno unset.
        If custrec.OverRideTax = True AndAlso (custrec.TaxCode = 2 Or custrec.TaxCode = 11) Then
            cust.salestaxoverrideno = Common.C_Vattable.VATzeroExportedGoods(ddx).vatno
        End If
        ' The customer is saved before setMapping, so the mapping stores custno as it reads after
        ' the save; ImportDelContact later finds the customer through this mapping.
        ddx.Save(cust)
        setMapping(Of Customer.Dbmaster)(custrec.CustomerCode, cust.custno)

        ' A billing address is added only when the first line is present; the other four lines go
        ' to ParseAddress even when they are empty.
        If Not String.IsNullOrEmpty(custrec.Address1) Then
            Dim caddress = CustomerAddress(ddx, New List(Of String)({custrec.Address1, custrec.Address2, custrec.Address3, custrec.Address4, custrec.Address5}))
            ' The type is set again here, on the address object that the caller saves with its own
            ' context rather than the one CustomerAddress opened.
            caddress.addresstypeno = Common.C_Addresstype.Billing(ddx).addresstypeno
            caddress.setCust(cust)
            ddx.Save(caddress)
        End If

        ' Balance lines are posted only when this importer option is on, but the total for CTotals
        ' below is computed either way.
        If Importer.option_CustomerBalances Then

            Dim totaltocheck As Decimal = 0

            ' Posts one period balance as a single line in the journal for that date. It holds the
            ' instance lock because _Cjournals and its journals are shared by every customer
            ' record.
            Dim addAmount = Sub(datum As Date, balance As Decimal)
                                SyncLock Me

                                    Dim compare = balance
                                    ' The balance is rounded to cents first, so a balance such as
                                    ' 0.004 counts as zero and adds no line.
                                    compare = Math.Round(compare, 2)
                                    totaltocheck = balance
                                    If compare = 0 Then
                                        Return
                                    End If

                                    ' All customers' balances for the same period end go into one
                                    ' journal, so there is one journal per distinct date rather
                                    ' than one per customer.
                                    Dim dbj = newJLine(ddx, datum)
                                    Dim istr = dbj.addLine()
                                    istr.customerno = cust.custno
                                    istr.description = String.Format("Pastel Balance {0:dd MMM yyyy}", datum)
                                    istr.reference = istr.description
                                    istr.transdate = datum
                                    ' Every balance line uses the GL account that the importer
                                    ' holds under "import.balances".
                                    istr.glaccno = Importer.getObject(Of GL.Glaccount)("import.balances").accountno

                                    istr.vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno


                                    ' The sign picks the side: 120.50 becomes a debit of 120.50,
                                    ' and -42.75 becomes a credit of 42.75.
                                    If compare > 0 Then
                                        istr.debit = compare
                                    Else
                                        istr.credit = Math.Abs(compare)
                                    End If
                                End SyncLock
                            End Sub


            ' Last year's twelve period-end balances are posted first, then this year's thirteen;
            ' LastBal13 is used neither here nor in the total below.
            addAmount(_accperiodsLastYear.GetPeriod(1).End, custrec.LastBal1)
            addAmount(_accperiodsLastYear.GetPeriod(2).End, custrec.LastBal2)
            addAmount(_accperiodsLastYear.GetPeriod(3).End, custrec.LastBal3)
            addAmount(_accperiodsLastYear.GetPeriod(4).End, custrec.LastBal4)
            addAmount(_accperiodsLastYear.GetPeriod(5).End, custrec.LastBal5)
            addAmount(_accperiodsLastYear.GetPeriod(6).End, custrec.LastBal6)
            addAmount(_accperiodsLastYear.GetPeriod(7).End, custrec.LastBal7)
            addAmount(_accperiodsLastYear.GetPeriod(8).End, custrec.LastBal8)
            addAmount(_accperiodsLastYear.GetPeriod(9).End, custrec.LastBal9)
            addAmount(_accperiodsLastYear.GetPeriod(10).End, custrec.LastBal10)
            addAmount(_accperiodsLastYear.GetPeriod(11).End, custrec.LastBal11)
            addAmount(_accperiodsLastYear.GetPeriod(12).End, custrec.LastBal12)

            addAmount(_accperiodsThisYear.GetPeriod(1).End, custrec.Balance1)
            addAmount(_accperiodsThisYear.GetPeriod(2).End, custrec.Balance2)
            addAmount(_accperiodsThisYear.GetPeriod(3).End, custrec.Balance3)
            addAmount(_accperiodsThisYear.GetPeriod(4).End, custrec.Balance4)
            addAmount(_accperiodsThisYear.GetPeriod(5).End, custrec.Balance5)
            addAmount(_accperiodsThisYear.GetPeriod(6).End, custrec.Balance6)
            addAmount(_accperiodsThisYear.GetPeriod(7).End, custrec.Balance7)
            addAmount(_accperiodsThisYear.GetPeriod(8).End, custrec.Balance8)
            addAmount(_accperiodsThisYear.GetPeriod(9).End, custrec.Balance9)
            addAmount(_accperiodsThisYear.GetPeriod(10).End, custrec.Balance10)
            addAmount(_accperiodsThisYear.GetPeriod(11).End, custrec.Balance11)
            addAmount(_accperiodsThisYear.GetPeriod(12).End, custrec.Balance12)
            addAmount(_accperiodsThisYear.GetPeriod(13).End, custrec.Balance13)
        End If

        ' The total adds up the same 25 balances that addAmount may post, whether or not they were
        ' posted.
        Dim total As Decimal = 0

        total += custrec.LastBal1

        total += custrec.LastBal2

        total += custrec.LastBal3

        total += custrec.LastBal4

        total += custrec.LastBal5

        total += custrec.LastBal6

        total += custrec.LastBal7

        total += custrec.LastBal8

        total += custrec.LastBal9

        total += custrec.LastBal10

        total += custrec.LastBal11

        total += custrec.LastBal12

        total += custrec.Balance1

        total += custrec.Balance2

        total += custrec.Balance3

        total += custrec.Balance4

        total += custrec.Balance5

        total += custrec.Balance6

        total += custrec.Balance7

        total += custrec.Balance8

        total += custrec.Balance9

        total += custrec.Balance10

        total += custrec.Balance11

        total += custrec.Balance12

        total += custrec.Balance13

        SyncLock Me
            ' The total is rounded to two decimals with SmartRound and appended under the instance
            ' lock, because CTotals is one list shared by all records.
            CTotals.Add(New CustomerTotal(custrec.CustomerCode, Utils.SmartRound(total, 2)))
        End SyncLock

    End Sub


    ''' <summary>
    ''' Holds one customer master record as filled by PastelPartner.FillStruct. ImportCustomer reads
    ''' only some of it: the code, name, category, balances, addresses, terms, flags, tax fields,
    ''' credit limit and create date.
    ''' </summary>
    Public NotInheritable Class ACCMASD
        Public Category As Integer
        Public CustomerCode As String
        Public CustomerDesc As String
        Public Balance1 As Decimal
        Public Balance2 As Decimal
        Public Balance3 As Decimal
        Public Balance4 As Decimal
        Public Balance5 As Decimal
        Public Balance6 As Decimal
        Public Balance7 As Decimal
        Public Balance8 As Decimal
        Public Balance9 As Decimal
        Public Balance10 As Decimal
        Public Balance11 As Decimal
        Public Balance12 As Decimal
        Public Balance13 As Decimal
        Public LastBal1 As Decimal
        Public LastBal2 As Decimal
        Public LastBal3 As Decimal
        Public LastBal4 As Decimal
        Public LastBal5 As Decimal
        Public LastBal6 As Decimal
        Public LastBal7 As Decimal
        Public LastBal8 As Decimal
        Public LastBal9 As Decimal
        Public LastBal10 As Decimal
        Public LastBal11 As Decimal
        Public LastBal12 As Decimal
        Public LastBal13 As Decimal
        Public SalesBal1 As Decimal
        Public SalesBal2 As Decimal
        Public SalesBal3 As Decimal
        Public SalesBal4 As Decimal
        Public SalesBal5 As Decimal
        Public SalesBal6 As Decimal
        Public SalesBal7 As Decimal
        Public SalesBal8 As Decimal
        Public SalesBal9 As Decimal
        Public SalesBal10 As Decimal
        Public SalesBal11 As Decimal
        Public SalesBal12 As Decimal
        Public SalesBal13 As Decimal
        Public LastSalesBal1 As Decimal
        Public LastSalesBal2 As Decimal
        Public LastSalesBal3 As Decimal
        Public LastSalesBal4 As Decimal
        Public LastSalesBal5 As Decimal
        Public LastSalesBal6 As Decimal
        Public LastSalesBal7 As Decimal
        Public LastSalesBal8 As Decimal
        Public LastSalesBal9 As Decimal
        Public LastSalesBal10 As Decimal
        Public LastSalesBal11 As Decimal
        Public LastSalesBal12 As Decimal
        Public LastSalesBal13 As Decimal
        Public Address1 As String
        Public Address2 As String
        Public Address3 As String
        Public Address4 As String
        Public Address5 As String
        Public TaxCode As Integer
        Public ExemptRef As String
        Public SettlementTerms As Integer
        Public PaymentTerms As Integer
        Public Discount As Integer
        Public LastCrDate As Date
        Public LastCrAmount As Decimal
        Public Blocked As Boolean
        Public OpenItem As Boolean
        Public OverRideTax As Boolean
        Public MonthOrDay As Boolean
        Public IncExc As Boolean
        Public Country As String
        Public CurrencyCode As Integer
        Public CreditLimit As Integer
        Public InterestAfter As Integer
        Public PriceRegime As Integer
        Public UseAgedMessages As Integer
        Public CurrBalance1 As Decimal
        Public CurrBalance2 As Decimal
        Public CurrBalance3 As Decimal
        Public CurrBalance4 As Decimal
        Public CurrBalance5 As Decimal
        Public CurrBalance6 As Decimal
        Public CurrBalance7 As Decimal
        Public CurrBalance8 As Decimal
        Public CurrBalance9 As Decimal
        Public CurrBalance10 As Decimal
        Public CurrBalance11 As Decimal
        Public CurrBalance12 As Decimal
        Public CurrBalance13 As Decimal
        Public CurrLastBal1 As Decimal
        Public CurrLastBal2 As Decimal
        Public CurrLastBal3 As Decimal
        Public CurrLastBal4 As Decimal
        Public CurrLastBal5 As Decimal
        Public CurrLastBal6 As Decimal
        Public CurrLastBal7 As Decimal
        Public CurrLastBal8 As Decimal
        Public CurrLastBal9 As Decimal
        Public CurrLastBal10 As Decimal
        Public CurrLastBal11 As Decimal
        Public CurrLastBal12 As Decimal
        Public CurrLastBal13 As Decimal
        Public UserDefined1 As String
        Public UserDefined2 As String
        Public UserDefined3 As String
        Public UserDefined4 As String
        Public UserDefined5 As String
        Public Ageing1 As Decimal
        Public Ageing2 As Decimal
        Public Ageing3 As Decimal
        Public Ageing4 As Decimal
        Public Ageing5 As Decimal
        Public StatPrintorEmail As Integer
        Public DocPrintorEmail As Integer
        Public InterestPer As String
        Public Freight As String
        Public Ship As String
        Public Password As String
        Public LinkWeb As String
        Public LoyaltyProg As String
        Public Lcardnumber As String
        Public UpdatedOn As String
        Public CashAccount As String
        Public Spare As String
        Public CreateDate As Date
    End Class

    Private NotInheritable Class ACCDCAT

        Public Code As Integer

        Public Description As String
    End Class

    ''' <summary>
    ''' Adds a delivery address, and a contact when the record names one, to the customer the record's
    ''' account number (Number) is mapped to; records of unmapped customers are skipped.
    ''' </summary>
    Private Sub ImportDelContact(ByVal ddx As MelreDorContext, ByRef bits As String())
        Dim d As New ACCDELIV
        PastelPartner.FillStruct(bits, d)
        ' Because unmapped customers are skipped, Run has to process ACCMASD before ACCDELIV, or
        ' every delivery record would be dropped.
        If Not hasLocalID(Of Customer.Dbmaster)(d.Number) Then Return
        Dim cust = getLocalObject(Of Customer.Dbmaster)(ddx, d.Number)

        If Not String.IsNullOrEmpty(d.Address1) Then
            ' The delivery address is built the same way as the billing address; only its address
            ' type differs.
            Dim daddress = CustomerAddress(ddx, New List(Of String)({d.Address1, d.Address2, d.Address3, d.Address4, d.Address5}))
            daddress.addresstypeno = Common.C_Addresstype.Delivery(ddx).addresstypeno
            daddress.setCust(cust)
            ddx.Save(daddress)
        End If

        ' A contact is saved only when it has a non-blank name; its cell number falls back to the
        ' telephone number when the cell phone is blank.
        If Not String.IsNullOrWhiteSpace(d.Contact) Then
            Dim c As New Customer.Dbcontactdetail
            c.Init()
            c.custno = cust.custno
            c.name = d.Contact
            c.cellno = If(String.IsNullOrWhiteSpace(d.CellPhone), d.Telephone, d.CellPhone)
            c.emailaddress = d.Email
            ddx.Save(c)
        End If
    End Sub

    ''' <summary>
    ''' Holds one delivery record; Number carries the Pastel customer code that links it to a mapped
    ''' customer.
    ''' </summary>
    Public NotInheritable Class ACCDELIV
        Public Number As String
        Public Code As String
        Public Salesman As String
        Public Contact As String
        Public Telephone As String
        Public CellPhone As String
        Public Fax As String
        Public Address1 As String
        Public Address2 As String
        Public Address3 As String
        Public Address4 As String
        Public Address5 As String
        Public Email As String
        Public Spare As String
    End Class

    ''' <summary>
    ''' Builds an unsaved customer address from up to five raw lines. ParseAddress splits them into
    ''' three street lines, province, postcode, city and suburb, which are then resolved to country,
    ''' province, city and suburb numbers. Callers set the customer and type and save the address
    ''' themselves.
    ''' </summary>
    Private Function CustomerAddress(ddx As MelreDorContext, lines As List(Of String)) As Customer.Dbmasteraddress
        Dim paddress = ParseAddress(lines)

        ' use separate context because setmapping is thrown out when UI user no longer syncs.

        ddx = Main.newMelreDorContext(ddx)

        Dim local_postcode As String
        Try

            ' The lookups run between BeginSave and EndSave on the separate context; a deadlock
            ' anywhere in between is rolled back below.
            ddx.BeginSave(False, False, Nothing, Nothing)
            Dim dic = New Dictionary(Of String, Integer)
            Dim address As New Customer.Dbmasteraddress
            address.Init(ddx)

            address.addresstypeno = Common.C_Addresstype.Billing(ddx).addresstypeno
            address.add1 = paddress.Line1
            address.add2 = paddress.Line2
            address.add3 = paddress.Line3


            ' The country is always South Africa, and its number is looked up by that name.
            local_postcode = String.Format("Country:{0}", "South Africa")
            If dic.ContainsKey(local_postcode) Then
                address.countryno = dic(local_postcode)
            Else
                address.countryno = Common.C_Country.forName(ddx, "South Africa").countryno
                dic(local_postcode) = address.countryno
            End If
            If paddress.Province IsNot Nothing Then
                local_postcode = String.Format("Province:{0}", paddress.Province)
                If dic.ContainsKey(local_postcode) Then
                    address.provinceno = dic(local_postcode)
                Else
                    ' The province is matched by name within the country found above.
                    address.provinceno = Common.C_Province.forNameCountry(ddx, paddress.Province, address.countryno).provinceno
                    dic(local_postcode) = address.provinceno
                End If
            End If

            If paddress.Postcode IsNot Nothing Then
                address.zipcode = paddress.Postcode
            End If

            ' The city is matched by name together with the zipcode, which stays as Init left it
            ' when no postcode was parsed.
            If paddress.City IsNot Nothing Then
                local_postcode = String.Format("City:{0}:{1}", paddress.City, address.zipcode)
                If dic.ContainsKey(local_postcode) Then
                    address.cityno = dic(local_postcode)
                Else
                    address.cityno = Common.C_Town.CityFromNameZip(paddress.City, address.zipcode, ddx).townno
                    dic(local_postcode) = address.cityno
                End If
            End If

            ' A suburb is resolved only once a city has been, because the lookup needs the city
            ' number; a suburb without a city is dropped.
            If paddress.Suburb IsNot Nothing AndAlso address.cityno IsNot Nothing Then
                local_postcode = String.Format("Suburb:{0}:{1}", paddress.Suburb, address.cityno.Value)
                If dic.ContainsKey(local_postcode) Then
                    address.subburbno = dic(local_postcode)
                Else
                    address.subburbno = Common.C_Suburb.fromNameCity(ddx, paddress.Suburb, address.cityno.Value, paddress.Postcode).suburbno
                    dic(local_postcode) = address.subburbno
                End If
            End If

            ddx.EndSave(False)
            Return address
        Catch ddl As DatabaseDeadlockException
            ddx.RollbackTransaction()
            Return CustomerAddress(ddx, lines)
        End Try
    End Function

    ''' <summary>
    ''' Both are set by Run before any record is read; addAmount uses their period end dates as
    ''' journal dates.
    ''' </summary>
    Private _accperiodsLastYear As AccountingPeriods
    Private _accperiodsThisYear As AccountingPeriods

    ''' <summary>
    ''' Holds one journal per balance date, shared across all customer records; each journal and its
    ''' detail lines are saved only at the end of Run.
    ''' </summary>
    Private _Cjournals As New Dictionary(Of Date, Customer.Db_Journal)

    ''' <summary>
    ''' Returns the journal for a date and creates it on first use; an existing journal has its _ddx
    ''' set to the caller's context before it is returned.
    ''' </summary>
    Private Function newJLine(ddx As MelreDorContext, datum As Date) As Customer.Db_Journal
        If _Cjournals.ContainsKey(datum) Then
            _Cjournals(datum)._ddx = ddx
            Return _Cjournals(datum)
        End If
        _Cjournals(datum) = New Customer.Db_Journal
        _Cjournals(datum).Init(ddx)
        _Cjournals(datum).description = String.Format("Pastel Balance {0:dd MMM yyyy}", datum)
        Return _Cjournals(datum)
    End Function

    ''' <summary>
    ''' Both import passes must finish before the journals are saved, because any customer record
    ''' may add lines to the journal for any date.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)

        _accperiodsLastYear = getObject(Of AccountingPeriods)("lastyear")
        _accperiodsThisYear = getObject(Of AccountingPeriods)("thisyear")


        DeliverP(ddx, "ACCMASD", AddressOf ImportCustomer, True, False)
        DeliverP(ddx, "ACCDELIV", AddressOf ImportDelContact, True, False)

        For Each dbj In _Cjournals.Values
            ddx.Save(dbj)
            dbj.Details.Save(ddx)
        Next


        ' Publishes every imported customer's balance total under the name "CustomerTotals" after
        ' all records are processed.
        setObject(Of CustomerTotals)("CustomerTotals", CTotals)

    End Sub

    ''' <summary>
    ''' Pairs a Pastel customer code with its 25-period balance total as ImportCustomer rounded it.
    ''' </summary>
    Public Class CustomerTotal
        Public Code As String
        Public Total As Decimal
        Public Sub New(c As String, t As Decimal)
            Code = c
            Total = t
        End Sub
    End Class
    Public Class CustomerTotals
        Inherits List(Of CustomerTotal)
    End Class

    ''' <summary>
    ''' ImportCustomer adds one entry for each record it does not skip, and Run publishes the list
    ''' once both passes are done.
    ''' </summary>
    Private CTotals As New CustomerTotals

End Class
