' Imports supplier rows ("ACCMASC") into Supplier.Crmaster records, updating a supplier with the
' same code if one already exists. It attaches billing and delivery addresses and records a
' mapping from supplier number to creditorno. Depending on the Importer options, it also turns the
' row's period balances into journal lines. Lines are grouped into one Cr_Journal per date in
' _Cjournals, which all rows share. Run must load both period sets before any row is imported, and
' it saves the journals only after every row has been delivered.
Imports melredor

Imports FirebirdSql.Data.FirebirdClient

Public Class PastelPartnerSupplier
    Inherits PastelPartnerBase

#Region "Public Properties"

    Public Overrides Property Name As String = "Supplier"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Set by Run from the "lastyear" object; the end dates of its periods 1 to 12 date the
    ''' LastBalance lines.
    ''' </summary>
    Private _accperiodsLastYear As AccountingPeriods


    ''' <summary>
    ''' Set by Run from the "thisyear" object; the end dates of its periods 1 to 12 date the Balance
    ''' lines.
    ''' </summary>
    Private _accperiodsThisYear As AccountingPeriods

    ''' <summary>
    ''' Handles one delivered row: parses it into ACCMASC, upserts the supplier, adds addresses,
    ''' records the mapping, then posts balances according to the Importer options.
    ''' </summary>
    Private Sub Import(ddx As MelreDorContext, bits As String())
        Dim obj As Supplier.Crmaster
        Dim item As New ACCMASC
        PastelPartner.FillStruct(bits, item)

        ' A supplier number that is already mapped stops the whole row here, including its
        ' addresses and balances.
        If hasLocalID(Of Supplier.Crmaster)(item.Number) Then
            Exit Sub
        End If

        obj = New Supplier.Crmaster()
        obj.Init(ddx)

        ' A supplier found by code replaces the fresh record, so a reimport overwrites that
        ' supplier's fields instead of adding a second one.
        Dim temp As Supplier.Crmaster
        temp = Supplier.Crmaster.forSupplierCode(ddx, item.Number, False)
        If temp IsNot Nothing Then
            obj = temp
        End If

        obj.crcode = item.Number
        obj.nametrading = item.Description
        obj.nameregistered = item.Description
        obj.terms = item.PaymentTerms
        ' aktief is the inverse of the source Blocked flag.
        obj.aktief = Not item.Blocked
        obj.creditlimit = item.CreditLimit
        obj.telno = item.Telephone
        obj.faxno = item.Fax
        obj.email_admin = item.Email
        obj.accountant_name = item.Contact

        ' Saved before the addresses and the mapping, which link to obj and read its creditorno.
        ddx.Save(obj)

        ' Adress
        If Not String.IsNullOrEmpty(item.Address1) Then
            Dim add = SupplierAddress(ddx, New List(Of String)({item.Address1, item.Address2, item.Address3, item.Address4, item.Address5}))
            ' SupplierAddress always returns a billing-typed record; the type is set again here,
            ' and the delivery branch below overrides it with the delivery type.
            add.addresstypeno = Common.C_Addresstype.Billing(ddx).addresstypeno
            add.setCreditor(obj)
            ddx.Save(add)
        End If

        If Not String.IsNullOrEmpty(item.DeliveryAddress1) Then
            Dim add = SupplierAddress(ddx, New List(Of String)({item.DeliveryAddress1, item.DeliveryAddress2, item.DeliveryAddress3, item.DeliveryAddress4, item.DeliveryAddress5}))
            add.addresstypeno = Common.C_Addresstype.Delivery(ddx).addresstypeno
            add.setCreditor(obj)
            ddx.Save(add)
        End If

        setMapping(Of Supplier.Crmaster)(item.Number, obj.creditorno)

        ' Add Balance
        If Importer.option_SupplierDetail And Not Importer.option_SupplierBalances And Math.Round(item.LastBalance1, 2) <> 0 Then
            ' Transaction
            Dim datum As Date = _accperiodsLastYear.GetPeriod(1).End
            Dim bedrag = item.LastBalance1
            ' Decimal Math.Round defaults to banker's rounding, so 12.345 becomes 12.34 while
            ' 12.355 becomes 12.36.
            bedrag = Math.Round(bedrag, 2)

            ' Lines for the same date from different suppliers land in one shared journal.
            Dim line = newJLine(ddx, datum)
            line.supplierno = obj.creditorno
            line.description = String.Format("Pastel Balance {0:dd MMM yyyy}", datum)
            line.reference = line.description
            line.transdate = datum
            ' Every balance line posts to the GL account held under "import.balances" with the
            ' not-applicable VAT type.
            line.glaccno = Importer.getObject(Of GL.Glaccount)("import.balances").accountno
            line.vattypeno = ddx.DefaultTaxSystem.NotApplicable().vatno

            ' The sign picks the side: 12.34 becomes debit 12.34, and -12.34 becomes credit 12.34.
            If bedrag > 0 Then
                line.debit = Math.Abs(bedrag)
            Else
                line.credit = Math.Abs(bedrag)
            End If
        End If

        ' Full balances mode posts up to 24 lines, one per period end, for last year periods 1 to
        ' 12 and then this year periods 1 to 12.
        If Importer.option_SupplierBalances Then
            Dim total As Decimal = 0D
            Dim fn = Sub(datum As Date, balance As Decimal)
                         Dim bedrag = balance
                         bedrag = Math.Round(bedrag, 2)
                         total = balance

                         ' A balance that rounds to zero produces no line, so only periods with an
                         ' amount reach a journal.
                         If bedrag = 0 Then Exit Sub

                         Dim line = newJLine(ddx, datum)
                         line.supplierno = obj.creditorno
                         line.description = String.Format("Pastel Balance {0:dd MMM yyyy}", datum)
                         line.reference = line.description
                         line.transdate = datum
                         line.glaccno = Importer.getObject(Of GL.Glaccount)("import.balances").accountno
                         line.vattypeno = ddx.DefaultTaxSystem.NotApplicable().vatno

                         If bedrag > 0 Then
                             line.debit = Math.Abs(bedrag)
                         Else
                             line.credit = Math.Abs(bedrag)
                         End If
                     End Sub

            ' Each call pairs a period's end date with that period's balance; the date also picks
            ' which shared journal receives the line.
            fn.Invoke(_accperiodsLastYear.GetPeriod(1).End, item.LastBalance1)
            fn.Invoke(_accperiodsLastYear.GetPeriod(2).End, item.LastBalance2)
            fn.Invoke(_accperiodsLastYear.GetPeriod(3).End, item.LastBalance3)
            fn.Invoke(_accperiodsLastYear.GetPeriod(4).End, item.LastBalance4)
            fn.Invoke(_accperiodsLastYear.GetPeriod(5).End, item.LastBalance5)
            fn.Invoke(_accperiodsLastYear.GetPeriod(6).End, item.LastBalance6)
            fn.Invoke(_accperiodsLastYear.GetPeriod(7).End, item.LastBalance7)
            fn.Invoke(_accperiodsLastYear.GetPeriod(8).End, item.LastBalance8)
            fn.Invoke(_accperiodsLastYear.GetPeriod(9).End, item.LastBalance9)
            fn.Invoke(_accperiodsLastYear.GetPeriod(10).End, item.LastBalance10)
            fn.Invoke(_accperiodsLastYear.GetPeriod(11).End, item.LastBalance11)
            fn.Invoke(_accperiodsLastYear.GetPeriod(12).End, item.LastBalance12)

            fn.Invoke(_accperiodsThisYear.GetPeriod(1).End, item.Balance1)
            fn.Invoke(_accperiodsThisYear.GetPeriod(2).End, item.Balance2)
            fn.Invoke(_accperiodsThisYear.GetPeriod(3).End, item.Balance3)
            fn.Invoke(_accperiodsThisYear.GetPeriod(4).End, item.Balance4)
            fn.Invoke(_accperiodsThisYear.GetPeriod(5).End, item.Balance5)
            fn.Invoke(_accperiodsThisYear.GetPeriod(6).End, item.Balance6)
            fn.Invoke(_accperiodsThisYear.GetPeriod(7).End, item.Balance7)
            fn.Invoke(_accperiodsThisYear.GetPeriod(8).End, item.Balance8)
            fn.Invoke(_accperiodsThisYear.GetPeriod(9).End, item.Balance9)
            fn.Invoke(_accperiodsThisYear.GetPeriod(10).End, item.Balance10)
            fn.Invoke(_accperiodsThisYear.GetPeriod(11).End, item.Balance11)
            fn.Invoke(_accperiodsThisYear.GetPeriod(12).End, item.Balance12)
        End If
    End Sub

    ''' <summary>
    ''' Parses raw address lines with ParseAddress and builds an address record. Country, province,
    ''' city and suburb numbers are resolved inside a separate save batch on a new context made from
    ''' ddx. The record itself is not saved here; the caller sets its type and creditor and saves
    ''' it.
    ''' </summary>
    Private Function SupplierAddress(ddx As MelreDorContext, lines As List(Of String)) As Supplier.Crmasteraddress
        Dim item = ParseAddress(lines)
        ddx = Main.newMelreDorContext(ddx)
        Try
            ddx.BeginSave(False, False, Nothing, Nothing)

            ' Keys carry a kind prefix. City keys include the zipcode and suburb keys include the
            ' city number, so "City:Durban:4001" and "City:Durban:4000" resolve separately.
            Dim map = New Dictionary(Of String, Integer)()
            Dim obj As New Supplier.Crmasteraddress()
            Dim ref As String

            obj.Init(ddx)
            obj.addresstypeno = Common.C_Addresstype.Billing(ddx).addresstypeno

            obj.add1 = item.Line1
            obj.add2 = item.Line2
            obj.add3 = item.Line3

            ' The country is always looked up by the fixed name "South Africa".
            ref = String.Format("Country:{0}", "South Africa")
            If map.ContainsKey(ref) Then
                obj.countryno = map(ref)
            Else
                obj.countryno = Common.C_Country.forName(ddx, "South Africa").countryno
                map(ref) = obj.countryno
            End If

            ' The province is looked up only when the parser found one, and only within the
            ' resolved country.
            If item.Province IsNot Nothing Then
                ref = String.Format("Province:{0}", item.Province)
                If map.ContainsKey(ref) Then
                    obj.provinceno = map(ref)
                Else
                    obj.provinceno = Common.C_Province.forNameCountry(ddx, item.Province, obj.countryno).provinceno
                    map(ref) = obj.provinceno
                End If
            End If
            If item.Postcode IsNot Nothing Then
                obj.zipcode = item.Postcode
            End If

            ' The city lookup passes the current zipcode, which is the parsed postcode when one
            ' was found.
            If item.City IsNot Nothing Then
                ref = String.Format("City:{0}:{1}", item.City, obj.zipcode)
                If map.ContainsKey(ref) Then
                    obj.cityno = map(ref)
                Else
                    obj.cityno = Common.C_Town.CityFromNameZip(item.City, obj.zipcode, ddx).townno
                    map(ref) = obj.cityno
                End If
            End If
            ' A suburb is resolved only when a city number exists, because the lookup is scoped to
            ' that city.
            If item.Suburb IsNot Nothing AndAlso obj.cityno IsNot Nothing Then
                ref = String.Format("Suburb:{0}:{1}", item.Suburb, obj.cityno.Value)
                If map.ContainsKey(ref) Then
                    obj.subburbno = map(ref)
                Else
                    obj.subburbno = Common.C_Suburb.fromNameCity(ddx, item.Suburb, obj.cityno.Value, item.Postcode).suburbno
                    map(ref) = obj.subburbno
                End If
            End If
            ' Closes the save batch so any lookup records created above are committed before the
            ' address is returned.
            ddx.EndSave(False)
            Return obj
        Catch ex As DatabaseDeadlockException
            ddx.RollbackTransaction()
            Return SupplierAddress(ddx, lines)
        End Try
    End Function


    ''' <summary>
    ''' One journal per balance date, shared by all rows. newJLine fills it during delivery, and Run
    ''' saves it afterwards.
    ''' </summary>
    Private ReadOnly _Cjournals As New Dictionary(Of Date, Supplier.Cr_Journal)

    ' Create or Fetch journal line
    Private Function newJLine(ddx As MelreDorContext, datum As Date) As Supplier.Cr_Journal_Detail
        ' Locking serialises access to _Cjournals, so two callers cannot both create a journal for
        ' the same date.
        SyncLock Me
            If _Cjournals.ContainsKey(datum) Then
                ' A cached journal is handed the caller's context before a line is added to it.
                _Cjournals(datum)._ddx = ddx
                Return _Cjournals(datum).addLine()
            End If

            Dim journal = New Supplier.Cr_Journal()
            journal.Init(ddx)
            journal.description = String.Format("Pastel Balance {0:dd MMM yyyy}", datum)
            Dim line = journal.addLine()
            _Cjournals(datum) = journal

            Return line
        End SyncLock
    End Function

#End Region

#Region "Partner Implementation"

    ''' <summary>
    ''' Loads both period sets before delivery, because Import reads them for every balance line.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)
        _accperiodsLastYear = getObject(Of AccountingPeriods)("lastyear")
        _accperiodsThisYear = getObject(Of AccountingPeriods)("thisyear")

        DeliverP(ddx, "ACCMASC",
                         Sub(addx, ByRef bits)
                             ' A "0" is put in front of the row's fields before Import parses
                             ' them, shifting every source field one place to the right.
                             Dim mybits As New List(Of String)(bits)
                             mybits.Insert(0, "0")
                             Import(addx, mybits.ToArray)
                         End Sub, True, False)

        ' Save Journals & Details
        For Each Item In _Cjournals.Values
            ddx.Save(Item)

            For Each line In Item.Details
                If Not ddx.Exists(Of Supplier.Crmaster)(line.supplierno) Then
                    Throw New Exception(String.Format("heck? {0}", line.supplierno))
                End If
            Next

            Item.Details.Save(ddx)
        Next

    End Sub

#End Region

#Region "Partner Class"

    Public NotInheritable Class ACCMASC
        Public Category As Integer
        Public Number As String
        Public Description As String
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
        Public LastBalance1 As Decimal
        Public LastBalance2 As Decimal
        Public LastBalance3 As Decimal
        Public LastBalance4 As Decimal
        Public LastBalance5 As Decimal
        Public LastBalance6 As Decimal
        Public LastBalance7 As Decimal
        Public LastBalance8 As Decimal
        Public LastBalance9 As Decimal
        Public LastBalance10 As Decimal
        Public LastBalance11 As Decimal
        Public LastBalance12 As Decimal
        Public LastBalance13 As Decimal
        Public SalesBalance1 As Decimal
        Public SalesBalance2 As Decimal
        Public SalesBalance3 As Decimal
        Public SalesBalance4 As Decimal
        Public SalesBalance5 As Decimal
        Public SalesBalance6 As Decimal
        Public SalesBalance7 As Decimal
        Public SalesBalance8 As Decimal
        Public SalesBalance9 As Decimal
        Public SalesBalance10 As Decimal
        Public SalesBalance11 As Decimal
        Public SalesBalance12 As Decimal
        Public SalesBalance13 As Decimal
        Public LastSalesBalance1 As Decimal
        Public LastSalesBalance2 As Decimal
        Public LastSalesBalance3 As Decimal
        Public LastSalesBalance4 As Decimal
        Public LastSalesBalance5 As Decimal
        Public LastSalesBalance6 As Decimal
        Public LastSalesBalance7 As Decimal
        Public LastSalesBalance8 As Decimal
        Public LastSalesBalance9 As Decimal
        Public LastSalesBalance10 As Decimal
        Public LastSalesBalance11 As Decimal
        Public LastSalesBalance12 As Decimal
        Public LastSalesBalance13 As Decimal

        Public Address1 As String
        Public Address2 As String
        Public Address3 As String
        Public Address4 As String
        Public Address5 As String
        Public TaxCode As Integer
        Public ExemptRef As String
        Public SettlementTerms As Integer
        Public PaymentTerms As Integer
        Public LastCrDate As Date
        Public LastCrAmount As Decimal
        Public Blocked As Boolean
        Public OpenItem As Boolean
        Public OverrideTax As Boolean
        Public MonthorDay As Boolean
        Public IncExc As Boolean
        Public Country As String
        Public CurrencyCode As Integer
        Public CreditLimit As Integer
        Public Contact As String
        Public Telephone As String
        Public CellPhone As String
        Public Fax As String
        Public DeliveryAddress1 As String
        Public DeliveryAddress2 As String
        Public DeliveryAddress3 As String
        Public DeliveryAddress4 As String
        Public DeliveryAddress5 As String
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
        Public CurrLastBalance1 As Decimal
        Public CurrLastBalance2 As Decimal
        Public CurrLastBalance3 As Decimal
        Public CurrLastBalance4 As Decimal
        Public CurrLastBalance5 As Decimal
        Public CurrLastBalance6 As Decimal
        Public CurrLastBalance7 As Decimal
        Public CurrLastBalance8 As Decimal
        Public CurrLastBalance9 As Decimal
        Public CurrLastBalance10 As Decimal
        Public CurrLastBalance11 As Decimal
        Public CurrLastBalance12 As Decimal
        Public CurrLastBalance13 As Decimal
        Public UserDefined1 As String
        Public UserDefined2 As String
        Public UserDefined3 As String
        Public UserDefined4 As String
        Public UserDefined5 As String
        Public AgeingBal120 As Decimal
        Public AgeingBal090 As Decimal
        Public AgeingBal060 As Decimal
        Public AgeingBal030 As Decimal
        Public AgeingBal000 As Decimal
        Public UseAgedMessages As Integer
        Public Email As String
        Public StatPrintorEmail As Integer
        Public DocPrintOrEmail As Integer
        Public Freight As String
        Public Ship As String
        Public PassWord As String
        Public Link1099 As String
        Public DefaultContraAccount As String
        Public UpdatedOn As String
        Public Spare As String
        Public CreateDate As Date
    End Class

#End Region

End Class
