' Imports supplier master records, their billing addresses and aged opening balances from a mapped
' file, and builds export rows that use the same column headings. The constructor maps file
' headings to internal keys. The base class then raises Pre once, OnRow for each data row, and
' After at the end. Pre creates one supplier journal that every row appends balance lines to, and
' After posts that journal or, when it is not valid, saves its lines and reports the error.
' OpeningBalancesGLAccNo must be set before rows are processed, because every journal line is
' posted against it.
Imports melredor

Public Class SupplierFileImport
	Inherits FileImportBase

	''' <summary>
	''' One journal is shared by the whole import run: Pre creates it, each OnRow call adds lines to
	''' it, and After posts or saves it.
	''' </summary>
	Private _journal As Supplier.Cr_Journal = Nothing

	''' <summary>
	''' Backing field for the contra GL account that receives every imported balance line; it stays
	''' empty until a caller sets it.
	''' </summary>
	Private _OpeningBalancesGLAccNo As Integer?

	''' <summary>
	''' GLAccNo for openning balances
	''' </summary>
	Public Property OpeningBalancesGLAccNo As Integer?
		Get
			Return _OpeningBalancesGLAccNo
		End Get
		Set(value As Integer?)
			_OpeningBalancesGLAccNo = value
			' Raises a change notification so bound views see the new account.
			PropertyHasChanged("OpeningBalancesGLAccNo")
		End Set
	End Property

	''' <summary>
	''' Guards the import: the row handler converts this account to a plain Integer, so it needs a
	''' value before any row is read.
	''' </summary>
	Public Sub Check()
		If Not OpeningBalancesGLAccNo.HasValue Then Throw New InvalidBizException("Opening Balance GL Account Required")
	End Sub

	''' <summary>
	''' Each mapping links a file column heading to the internal key that the row handler reads
	''' through getValues and hasValue; only the supplier code and trading name columns are
	''' required.
	''' </summary>
	Public Sub New(ddx As MelreDorContext)
		addMap("Supplier Code", "crcode").Required = True
		addMap("Trading Name", "nametrading").Required = True
		addMap("Name Registered", "nameregistered")
		addMap("Registration No", "companyno")
		addMap("Acc.no at supplier", "craccnoatsup")
		addMap("TelNo", "telno")
		addMap("FaxNo", "faxno")
		addMap("E-mail Orders", "email_orders")
		addMap("E-mail Admin", "email_admin")
		addMap("Terms", "terms")
		addMap("Is VAT Registered", "is_vat_registered")
		addMap("VAT Registration No", "vatregistration")
		addMap("Status", "status")
		addMap("Settlement Discount", "settlementdiscount")
		addMap("Billing Adr Line 1", "billing.address1")
		addMap("Billing Adr Line 2", "billing.address2")
		addMap("Billing Adr Line 3", "billing.address3")
		addMap("Billing Adr Line 4", "billing.address4")
		addMap("Billing Adr Suburb", "billing.suburb")
		addMap("Billing Adr City", "billing.city")
		addMap("Billing Adr Province", "billing.province")
		addMap("Billing Adr Country", "billing.country")
		addMap("Billing Adr Postcode", "billing.postcode")
		' The seven age buckets become separate opening-balance journal lines, each back-dated by
		' one more month.
		addMap("Age Analysis Current", "age.current")
		addMap("Age Analysis 30", "age.30")
		addMap("Age Analysis 60", "age.60")
		addMap("Age Analysis 90", "age.90")
		addMap("Age Analysis 120", "age.120")
		addMap("Age Analysis 150", "age.150")
		addMap("Age Analysis 180", "age.180")

	End Sub

	''' <summary>
	''' Builds one export row for a supplier, keyed by the same headings the constructor maps, so
	''' the exported file can be read back by this import.
	''' </summary>
	Public Function GetExportRow(supplier As melredor.Supplier.Crmaster) As Dictionary(Of String, Object)
		Dim row As New Dictionary(Of String, Object)()
		row("Supplier Code") = supplier.crcode
		row("Trading Name") = supplier.nametrading
		row("Name Registered") = supplier.nameregistered
		row("Registration No") = supplier.companyno
		row("Acc.no at supplier") = supplier.craccnoatsup
		row("TelNo") = supplier.telno
		row("FaxNo") = supplier.faxno
		row("E-mail Orders") = supplier.email_orders
		row("E-mail Admin") = supplier.email_admin
		row("Terms") = supplier.terms
		row("Is VAT Registered") = supplier.is_vat_registered
		row("VAT Registration No") = supplier.vatregistration
		' The status is exported by its description rather than its number, matching the import,
		' which looks a status up by name.
		If supplier.statusno1.HasValue Then
			row("Status") = DirectCast(supplier.Status1, DD.Supplier.Crstatus).description
		Else
			row("Status") = Nothing
		End If
		row("Settlement Discount") = supplier.settlementdiscount

		' Address columns start empty so each key is present even when the supplier has no billing
		' address.
		row("Billing Adr Line 1") = Nothing
		row("Billing Adr Line 2") = Nothing
		row("Billing Adr Line 3") = Nothing
		row("Billing Adr Suburb") = Nothing
		row("Billing Adr City") = Nothing
		row("Billing Adr Province") = Nothing
		row("Billing Adr Country") = Nothing
		row("Billing Adr Postcode") = Nothing
		If supplier.BillingAddress Is Nothing Then
		Else
			row("Billing Adr Line 1") = DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).add1
			row("Billing Adr Line 2") = DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).add2
			row("Billing Adr Line 3") = DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).add3
			' Each lookup is followed only when its foreign key is set; otherwise the column keeps
			' the Nothing assigned above.
			If DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).subburbno.HasValue Then row("Billing Adr Suburb") = DirectCast(DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).Subburb, DD.Common.C_Suburb).suburb
			If DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).cityno.HasValue Then row("Billing Adr City") = DirectCast(DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).City, DD.Common.C_Town).town
			If DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).provinceno.HasValue Then row("Billing Adr Province") = DirectCast(DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).Province, DD.Common.C_Province).province
			If DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).countryno.HasValue Then row("Billing Adr Country") = DirectCast(DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).Country, DD.Common.C_Country).countryname
			row("Billing Adr Postcode") = DirectCast(supplier.BillingAddress, DD.Supplier.Crmasteraddress).zipcode
		End If

		' The age analysis is computed as of today, so the bucket amounts shift as time passes;
		' when it returns Nothing, every bucket stays zero.
		Dim aging = melredor.Supplier.CrMasterExtended.AgeAnalysis(supplier._ddx, supplier.creditorno, DateTime.Today)
		row("Age Analysis Current") = 0
		row("Age Analysis 30") = 0
		row("Age Analysis 60") = 0
		row("Age Analysis 90") = 0
		row("Age Analysis 120") = 0
		row("Age Analysis 150") = 0
		row("Age Analysis 180") = 0
		If aging Is Nothing Then
		Else
			row("Age Analysis Current") = aging.b_0
			row("Age Analysis 30") = aging.b_30
			row("Age Analysis 60") = aging.b_60
			row("Age Analysis 90") = aging.b_90
			row("Age Analysis 120") = aging.b_120
			row("Age Analysis 150") = aging.b_150
			row("Age Analysis 180") = aging.b_180
		End If


		Return row
	End Function

	''' <summary>
	''' Runs once before the first row and starts a fresh journal for this run's opening balances.
	''' </summary>
	Private Sub _Pre(ddx As MelreDorContext) Handles MyBase.Pre
		_journal = New Supplier.Cr_Journal()
		_journal.Init(ddx)
		_journal.description = "Import Balances"
	End Sub

	''' <summary>
	''' Runs once after the last row. A valid journal is processed; an invalid one that has any
	''' lines is saved unprocessed, with its number and error added to Notices.
	''' </summary>
	Private Sub _After(ddx As MelreDorContext) Handles MyBase.After
		Me.ReportProgress(99, "Posting Journal")
		If _journal.isValid Then
			_journal.Process(ddx)
		Else
			' Count() returns an integer, which VB treats as True when it is nonzero, so a journal
			' with no lines is neither saved nor reported.
			If _journal.Details.Count() Then
				ddx.Save(_journal)
				_journal.Details.Save(ddx)
				Notices.Add(String.Format("Supplier Journal {0} - {1}", _journal.crjrnlno, _journal.Error))
			End If
		End If
	End Sub


	''' <summary>
	''' Upserts one supplier found by its code, then its billing address, then appends a journal
	''' line for each nonzero age bucket.
	''' </summary>
	Private Sub SupplierFileImport_OnRow(ByVal ddx As MelreDorContext, ByVal row As Dictionary(Of Integer, String)) Handles MyBase.OnRow
		Dim values = getValues(row)
		Dim newRow As Boolean = False
		' A column may be written only when it is mapped to a file column. A new supplier takes
		' every mapped column, while an existing supplier takes only columns whose map allows
		' updates. newRow is captured, so it is read at call time, after the lookup below has set
		' it.
		Dim hasValue As Func(Of String, Boolean) = Function(k As String)
			Dim map = getMap(k)
			If Not map.ColumnIndex.HasValue Then Return False
			If newRow Then Return True
			Return map.Update
		End Function
		' Also requires a non-empty cell, for fields that are resolved by name lookup, where an
		' empty string cannot be looked up.
		Dim hasData As Func(Of String, Boolean) = Function(k As String) values(k) IsNot Nothing AndAlso Not String.IsNullOrEmpty(CStr(values(k))) AndAlso hasValue(k)

		Dim crcode As String = values("crcode")
		Dim objSupplier = Supplier.Crmaster.forSupplierCode(ddx, crcode, False)
		' An unknown code creates a new, active supplier, which switches hasValue to accept every
		' mapped column.
		If objSupplier Is Nothing Then
			objSupplier = New Supplier.Crmaster()
			objSupplier.Init(ddx)
			objSupplier.aktief = True
			newRow = True
		End If
		objSupplier.crcode = crcode
		If hasValue("nametrading") Then objSupplier.nametrading = values("nametrading")
		If hasValue("nameregistered") Then objSupplier.nameregistered = values("nameregistered")
		If hasValue("companyno") Then objSupplier.companyno = values("companyno")
		If hasValue("craccnoatsup") Then objSupplier.craccnoatsup = values("craccnoatsup")
		If hasValue("telno") Then objSupplier.telno = values("telno")
		If hasValue("faxno") Then objSupplier.faxno = values("faxno")
		If hasValue("email_orders") Then objSupplier.email_orders = values("email_orders")
		If hasValue("email_admin") Then objSupplier.email_admin = values("email_admin")
		If hasValue("terms") Then objSupplier.terms = CInt(values("terms"))
		If hasValue("is_vat_registered") Then objSupplier.is_vat_registered = CBool(values("is_vat_registered"))
		If hasValue("vatregistration") Then objSupplier.vatregistration = values("vatregistration")

		Dim nintStatus As Integer? = Nothing
		If hasValue("status") Then
			' A mapped but empty status cell clears the supplier's status instead of looking up an
			' empty name.
			If hasData("status") Then
				objSupplier.setStatus1(Supplier.Crstatus.forName(ddx, values("status")))
			Else
				objSupplier.statusno1 = nintStatus
			End If
		End If
		If hasValue("settlementdiscount") Then objSupplier.settlementdiscount = values("settlementdiscount")
		' The supplier is saved before its billing address is created and linked to it.
		ddx.Save(objSupplier)

		'billing address
		Dim billingAddress = objSupplier.BillingAddress
		' A billing address is created and typed as Billing only when the supplier has none;
		' otherwise the existing one is updated.
		If billingAddress Is Nothing Then
			billingAddress = New Supplier.Crmasteraddress
			billingAddress.Init(ddx)
			billingAddress.setCreditor(objSupplier)
			billingAddress.addresstypeno = Common.C_Addresstype.Billing(ddx).addresstypeno
		End If

		If hasValue("billing.address1") Then billingAddress.add1 = values("billing.address1")
		If hasValue("billing.address2") Then billingAddress.add2 = values("billing.address2")
		Dim addresslist As New List(Of String)
		If Not String.IsNullOrEmpty(values("billing.address3")) Then addresslist.Add(values("billing.address3"))
		If Not String.IsNullOrEmpty(values("billing.address4")) Then addresslist.Add(values("billing.address4"))
		Dim strAddress = Join(addresslist.ToArray(), ",")
		If hasValue("billing.address3") Or hasValue("billing.address4") Then billingAddress.add3 = strAddress
		' The postcode is set before the city, because the city lookup below uses it.
		If hasValue("billing.postcode") Then billingAddress.zipcode = values("billing.postcode")

		If hasData("billing.city") Then billingAddress.cityno = Common.C_Town.CityFromNameZip(values("billing.city"), billingAddress.zipcode, ddx).townno
		' A suburb is resolved only within a known city, using the city and the postcode.
		If billingAddress.cityno.HasValue Then
			If hasData("billing.suburb") Then billingAddress.subburbno = Common.C_Suburb.fromNameCity(ddx, values("billing.suburb"), billingAddress.cityno, billingAddress.zipcode).suburbno
		End If
		' The country is resolved before the province, because the province lookup is scoped by
		' countryno.
		If hasData("billing.country") Then billingAddress.countryno = Common.C_Country.forName(ddx, values("billing.country")).countryno
		If hasData("billing.province") Then billingAddress.provinceno = Common.C_Province.forNameCountry(ddx, values("billing.province"), billingAddress.countryno).provinceno
		ddx.Save(billingAddress)


		' The current-bucket line is dated the first of this month; older buckets step back one
		' month each from this date.
		Dim datDate = AppCore.Utils.DateFirstDayOfMonth(DateTime.Today)
		' Converts the nullable account to Integer; Check is what guarantees a value here.
		Dim intGLAcc As Integer = OpeningBalancesGLAccNo
		Dim decAmount0 As Decimal = AppCore.Utils.coalesce(values("age.current"), 0)
		Dim decAmount30 As Decimal = AppCore.Utils.coalesce(values("age.30"), 0)
		Dim decAmount60 As Decimal = AppCore.Utils.coalesce(values("age.60"), 0)
		Dim decAmount90 As Decimal = AppCore.Utils.coalesce(values("age.90"), 0)
		Dim decAmount120 As Decimal = AppCore.Utils.coalesce(values("age.120"), 0)
		Dim decAmount150 As Decimal = AppCore.Utils.coalesce(values("age.150"), 0)
		Dim decAmount180 As Decimal = AppCore.Utils.coalesce(values("age.180"), 0)

		' Setting a Decimal to Nothing makes it zero, so a bucket that may not be written gets no
		' journal line below.
		If Not hasValue("age.current") Then decAmount0 = Nothing
		If Not hasValue("age.30") Then decAmount30 = Nothing
		If Not hasValue("age.60") Then decAmount60 = Nothing
		If Not hasValue("age.90") Then decAmount90 = Nothing
		If Not hasValue("age.120") Then decAmount120 = Nothing
		If Not hasValue("age.150") Then decAmount150 = Nothing
		If Not hasValue("age.180") Then decAmount180 = Nothing

		Dim linedetails As Supplier.Cr_Journal_Detail
		' A Decimal in an If is True when nonzero, so zero buckets are skipped. A positive amount
		' is a credit to the supplier; a negative one is posted as a debit of its absolute value,
		' so -250 becomes a debit of 250.
		If decAmount0 Then
			linedetails = _journal.addLine()
			linedetails.setSupplier(objSupplier)
			linedetails.glaccno = intGLAcc
			linedetails.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
			linedetails.description = "Import"
			If decAmount0 > 0 Then
				linedetails.credit = decAmount0
			Else
				linedetails.debit = Math.Abs(decAmount0)
			End If
			' Subtracting 0 months keeps this line on the first of the current month.
			linedetails.transdate = DateSerial(datDate.Year, datDate.Month - 0, datDate.Day)
		End If
		If decAmount30 Then
			linedetails = _journal.addLine()
			linedetails.setSupplier(objSupplier)
			linedetails.glaccno = intGLAcc
			linedetails.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
			linedetails.description = "Import"
			If decAmount30 > 0 Then
				linedetails.credit = decAmount30
			Else
				linedetails.debit = Math.Abs(decAmount30)
			End If
			' DateSerial rolls months below 1 into the previous year, so in January, month 0
			' becomes December of the prior year.
			linedetails.transdate = DateSerial(datDate.Year, datDate.Month - 1, datDate.Day)
		End If

		If decAmount60 Then
			linedetails = _journal.addLine()
			linedetails.setSupplier(objSupplier)
			linedetails.glaccno = intGLAcc
			linedetails.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
			linedetails.description = "Import"
			If decAmount60 > 0 Then
				linedetails.credit = decAmount60
			Else
				linedetails.debit = Math.Abs(decAmount60)
			End If
			linedetails.transdate = DateSerial(datDate.Year, datDate.Month - 2, datDate.Day)
		End If

		If decAmount90 Then
			linedetails = _journal.addLine()
			linedetails.setSupplier(objSupplier)
			linedetails.glaccno = intGLAcc
			linedetails.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
			linedetails.description = "Import"
			If decAmount90 > 0 Then
				linedetails.credit = decAmount90
			Else
				linedetails.debit = Math.Abs(decAmount90)
			End If
			linedetails.transdate = DateSerial(datDate.Year, datDate.Month - 3, datDate.Day)
		End If
		If decAmount120 Then
			linedetails = _journal.addLine()
			linedetails.setSupplier(objSupplier)
			linedetails.glaccno = intGLAcc
			linedetails.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
			linedetails.description = "Import"
			If decAmount120 > 0 Then
				linedetails.credit = decAmount120
			Else
				linedetails.debit = Math.Abs(decAmount120)
			End If
			linedetails.transdate = DateSerial(datDate.Year, datDate.Month - 4, datDate.Day)
		End If
		If decAmount150 Then
			linedetails = _journal.addLine()
			linedetails.setSupplier(objSupplier)
			linedetails.glaccno = intGLAcc
			linedetails.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
			linedetails.description = "Import"
			If decAmount150 > 0 Then
				linedetails.credit = decAmount150
			Else
				linedetails.debit = Math.Abs(decAmount150)
			End If
			linedetails.transdate = DateSerial(datDate.Year, datDate.Month - 5, datDate.Day)
		End If
		If decAmount180 Then
			linedetails = _journal.addLine()
			linedetails.setSupplier(objSupplier)
			linedetails.glaccno = intGLAcc
			linedetails.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
			linedetails.description = "Import"
			If decAmount180 > 0 Then
				linedetails.credit = decAmount180
			Else
				linedetails.debit = Math.Abs(decAmount180)
			End If
			' From a month-3 date, 3 minus 6 gives month -3, which DateSerial turns into September
			' of the previous year.
			linedetails.transdate = DateSerial(datDate.Year, datDate.Month - 6, datDate.Day)
		End If
	End Sub

End Class
