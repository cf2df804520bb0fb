' Exchanges data with an external program through files in one folder. GetTransactions writes a
' transaction template, then reads an exported data file. The file holds "59" header rows and "61"
' item rows, grouped by their lsn value. Each kept header becomes one invoice, or a credit note
' when its total is not positive. Differences from the exported figures and caught exceptions are
' appended to the shared _problems and _exceptions lists. SendProducts writes the template and
' control files, exports unit prices and their tax rates as CSV, and only then starts the external
' program.
Imports melredor
Imports melredor.Stock
Imports melredor.Invoice
Imports melredor.Common
Imports System.IO

Public Class MX100
    ''' <summary>
    ''' Every file this class reads or writes, and the program it launches, is located by combining
    ''' this folder with a file name.
    ''' </summary>
    Private _path As String = "C:\MX100"
    ''' <summary>
    ''' FileDef hardcodes the same name "products.csv" in the control file, so the two must change
    ''' together.
    ''' </summary>
    Private _productfile As String = "products.csv"

    ''' <summary>
    ''' Messages are only appended in the shown code and never cleared, so repeated GetTransactions
    ''' calls accumulate them.
    ''' </summary>
    Private _problems As New List(Of String)
    ''' <summary>
    ''' Each exception caught while processing a document is added here, together with a matching
    ''' message in _problems.
    ''' </summary>
    Private _exceptions As New List(Of Exception)

    ''' <summary>
    ''' The template write and the data read are independent: ParseTransactionFile uses fixed column
    ''' positions rather than reading the template back.
    ''' </summary>
    Public Sub GetTransactions()
        TransactionFileDef()
        ParseTransactionFile()
    End Sub

    Private Sub TransactionFileDef()
        ' Read top to bottom, the uncommented codes give the column order ParseTransactionFile
        ' indexes. Under #59 there are 22 fields after the tag, from 59530 at parsed(1) to 59625
        ' at parsed(22). Under #61 there are 10 fields, from 61531 at parsed(1) to 61570 at
        ' parsed(10). Uncommenting, adding or removing a code shifts every later index.
        Dim tpl As String = <tpl>
                                  #59	// Live Store enquiry. Matches current format
                                  59530	// live store number
                                  59553   // day (Transaction Set Day)
                                  59554   // month (Transaction Set Month)
                                  59555   // year (Transaction Set Year)
                                  59556   // Hour (Transaction Set Hour)
                                  59557   // Mins (Transaction Set Minute)
                                  59532	// transaction count (Transactions in Set) (includes voids)
                                  59533	// Void Count (same)
                                  //59535   // Subtotal value (same)
                                  //59536   // receipt tax value (Tax Value)
                                  //59537   // receipt discount value (same)
                                  //59540   // receipt mode (Sales Mode )
                                  //59543   // discount mode (Receipt Discount Mode)
                                  //59563   // training flag (Operator Transaction Mode)
                                  //59568   // seq number (Transaction Set ID)
                                  //59569   // discount ref (Receipt Discount Ref)
                                  //59570   // add label flag (Add Label Mode)
                                  //59573   // Machine department 
                                  59583	// Operator Number
                                  //59581   // Transaction Count (net of voids)
                                  59582	// Transaction Items
                                  59601	// Tax Rate 1  Total
                                  59602	// Tax Rate 2  Total
                                  59603	// Tax Rate 3  Total
                                  //59604   // Tax Rate 4  Total
                                  //59605   // Tax Rate 5  Total
                                  //59606   // Tax Rate 6  Total
                                  //59607   // Tax Rate 7  Total
                                  //59608   // Tax Rate 8  Total
                                  //59609   // Tax Rate 9  Total
                                  //59610   // Tax Rate 10 Total
                                  //59584   // Discount Percentage
                                  59585	// Total
                                  59586	// Tendered Total
                                  //59587   // discount operator
                                  59621	// Payment Type 1  Tendered Amount
                                  59622	// Payment Type 2  Tendered Amount
                                  59623	// Payment Type 3  Tendered Amount
                                  //59624   // Payment Type 4  Tendered Amount
                                  //59625   // Payment Type 5  Tendered Amount
                                  //59626   // Payment Type 6  Tendered Amount
                                  //59627   // Payment Type 7  Tendered Amount
                                  //59628   // Payment Type 8  Tendered Amount
                                  //59629   // Payment Type 9  Tendered Amount
                                  //59631   // Payment Type 11 Tendered Amount
                                  //59632   // Payment Type 12 Tendered Amount
                                  //59633   // Payment Type 13 Tendered Amount
                                  //59634   // Payment Type 14 Tendered Amount
                                  //59635   // Payment Type 15 Tendered Amount
                                  59588	// change
                                  //59589   // Receipt Type
                                  59590	// machine id
                                  //59591   // text (paid out reason code / account ref)
                                  59580	// Receipt identifier 'R'
                                  59625   // Rounding Payment Value 5

                                  #61	// Transaction report
                                  61531	// PLU number
                                  //61534   // Receipt/Label (Transaction Mode)
                                  //61532   // Trading mode (Counter/Prepack)
                                  //61543   // Promotional Type (Transaction Promotion Type)    
                                  //61546   // Promotional value (PLU discount Value)
                                  //61548   // Tare or free or item (Transaction Quantity -Cases)
                                  61549	// Weight or item value  (Transaction quantity)
                                  61550	// Weighed/non-weighed flag
                                  //61551   // Upper/Lower Price base flag
                                  //61553   // Closed/Overridden Price flag (Pricing Mode)
                                  61555	// Unit or Item Price (Transaction Retail Price)
                                  61556	// Total price
                                  61557	// Operator Ref (Operator ID)
                                  //61560   // Department (Machine dept Number )
                                  61562	// Tax Ref (Tax Rate Reference)
                                  61563   // Transaction Type (same)
                                  61569	// Transaction Identifier 'T'
                                  61570	// Seq Number (Transaction Set ID)
                                  //61580   // Carcass Number
                                  //61581   // Group Number
                                  //61591   // Carcass PLU flag
                                  //61536   // Normal/Manual WT transaction flag                  
                               </tpl>.Value
        ' Trim strips the whitespace around the literal's first and last lines; inner lines keep
        ' their indentation.
        tpl = tpl.Trim()

        ParseTransactionFileDef(tpl)

        ' WriteAllText replaces any existing toutput.tpl and throws if the folder does not exist.
        Dim outfile As String = Path.Combine(_path, "toutput.tpl")
        File.WriteAllText(outfile, tpl)

    End Sub

    ''' <summary>
    ''' It only echoes the template to the console; nothing is stored or used by the parse.
    ''' </summary>
    Private Sub ParseTransactionFileDef(ByVal tpl As String)
        For Each line As String In tpl.Split(Chr(&HD))
            Console.WriteLine(line)
        Next
    End Sub

    Private Sub ParseTransactionFile()
        Dim datfile As String = Path.Combine(_path, "I_ascii.dat")
        ' If the file is missing this throws before the Try, so no records are processed.
        Dim fp As StreamReader = My.Computer.FileSystem.OpenTextFileReader(datfile)


        ' Need to keep records not invoices of type transactionitem-id
        Dim key1Records As New Dictionary(Of Long, Dictionary(Of String, Object))
        ' Items are grouped by lsn so each header can find its lines after the whole file has been
        ' read, wherever they appear relative to the header.
        Dim key2Records As New Dictionary(Of Long, List(Of Dictionary(Of String, Object)))
        Dim problem As String = ""
        Dim parsed As String()
        Dim line As String

        Try
            line = fp.ReadLine()
            While (Not line Is Nothing)
                ' The split has no quote handling, so a field is expected to hold no comma. Quotes
                ' stay on the values, which is why the tag is compared with its quotes and lsn
                ' strips them.
                parsed = line.Split(",")
                If (parsed(0) = Chr(34) & "59" & Chr(34)) Then
                    Dim r As New Dictionary(Of String, Object)
                    r("lsn") = parsed(1)
                    ' For example, a field of "1234" with quotes becomes 1234. Long.Parse throws
                    ' on a non-numeric value, which ends the read before any document is created.
                    r("lsn") = r("lsn").Replace("""", "")
                    r("lsn") = Long.Parse(r("lsn"))
                    ' Date and time parts stay strings here and are converted by late binding in
                    ' DateSerial and New DateTime below.
                    r("day") = parsed(2)
                    r("month") = parsed(3)
                    r("year") = parsed(4)
                    r("hour") = parsed(5)
                    r("minute") = parsed(6)
                    r("transaction_count") = parsed(7)
                    r("transaction_count") = Integer.Parse(r("transaction_count"))
                    r("void_count") = parsed(8)
                    r("operator_number") = parsed(9)
                    r("transaction_items") = parsed(10)
                    ' Money columns arrive in hundredths, so 1250 becomes 12.50. A leading minus
                    ' parses, so refunds carry negative totals.
                    r("tax_rate1_total") = Decimal.Parse(parsed(11)) / 100
                    r("tax_rate2_total") = Decimal.Parse(parsed(12)) / 100
                    r("tax_rate3_total") = Decimal.Parse(parsed(13)) / 100
                    r("total") = Decimal.Parse(parsed(14)) / 100
                    r("tendered_total") = Decimal.Parse(parsed(15)) / 100
                    r("payment_type1_amount") = Decimal.Parse(parsed(16)) / 100
                    r("payment_type2_amount") = Decimal.Parse(parsed(17)) / 100
                    r("payment_type3_amount") = Decimal.Parse(parsed(18)) / 100
                    r("change") = Decimal.Parse(parsed(19)) / 100
                    r("machineid") = parsed(20)
                    r("receipt_ident") = parsed(21)
                    r("rounding") = Decimal.Parse(parsed(22)) / 100

                    ' Headers with a zero count are dropped. A later header with the same lsn
                    ' replaces an earlier one, because the indexer overwrites.
                    If r("transaction_count") > 0 Then
                        key1Records(r("lsn")) = r
                    End If
                ElseIf parsed(0) = Chr(34) & "61" & Chr(34) Then
                    Dim r As New Dictionary(Of String, Object)
                    r("plu") = parsed(1)
                    ' Quantity is also in hundredths, so 150 becomes 1.5.
                    r("qty") = Decimal.Parse(parsed(2)) / 100
                    r("weighted") = parsed(3)
                    r("line_total_inc_raw") = Decimal.Parse(parsed(4)) / 100
                    r("line_total_inc") = Decimal.Parse(parsed(5)) / 100
                    r("operator_id") = Decimal.Parse(parsed(6))
                    r("tax_ref") = Decimal.Parse(parsed(7))
                    ' This decides which rows are booked: 0 on invoices and 2 on credit notes; any
                    ' other value is skipped.
                    r("trans_type") = Integer.Parse(parsed(8))
                    r("trans_ident") = parsed(9)
                    r("lsn") = parsed(10)
                    r("lsn") = r("lsn").Replace("""", "")
                    r("lsn") = Long.Parse(r("lsn"))

                    ' The list is created on the first item seen for an lsn, so every key in
                    ' key2Records has at least one row.
                    If Not key2Records.ContainsKey(r("lsn")) Then
                        key2Records(r("lsn")) = New List(Of Dictionary(Of String, Object))
                    End If
                    key2Records(r("lsn")).Add(r)

                End If

                line = fp.ReadLine()
            End While
        Finally
            fp.Close()
            fp.Dispose()

        End Try

        ' Actually process the records now
        Dim dd = melredor.Main.newMelreDorContext()
        For Each r As Dictionary(Of String, Object) In key1Records.Values
            ' A positive total makes an invoice. Zero or a negative total, such as -5.00, makes a
            ' credit note.
            If r("total") > 0 Then
                ' Create as invoice
                Dim invoice As New melredor.Invoice.Inv_Invoice
                invoice.__CustomRounding = True
                invoice.Init(dd)
                invoice.invoicetype = "C"
                ' The document date carries no time. The edit date gets the hour and minute, with
                ' seconds fixed at 1.
                invoice.invoicedate = DateSerial(r("year"), r("month"), r("day"))
                invoice.editdate = New DateTime(r("year"), r("month"), r("day"), r("hour"), r("minute"), 1)

                ' A header kept at 167 with no "61" row under its lsn gets an empty item list.
                Dim items As New List(Of Dictionary(Of String, Object))
                If key2Records.ContainsKey(r("lsn")) Then items = key2Records(r("lsn"))
                For Each item2 As Dictionary(Of String, Object) In items
                    ' Line building sits outside the Try below, so an exception here, such as a
                    ' failed Load or CInt, ends the whole loop.
                    If item2("trans_type") = 0 Then
                        ' The PLU is the unit price number that CommandFileProducts exported, so
                        ' it gives both the stock item and the unit the line is booked in.
                        Dim unit = dd.Load(Of melredor.Stock.Stock_Unit_Price)(CInt(item2("plu").Replace("""", "")))
                        Dim invLine As melredor.Invoice.Inv_Invoice_Detail

                        invLine = invoice.addLine(unit.stockno, unit.priceno, Nothing)
                        ' As on the refund path, a zero quantity is booked as one unit at the full
                        ' line total.
                        If item2("qty") = 0 Then
                            invLine.quantity = 1
                            invLine.unitprice_inc = item2("line_total_inc")
                        Else
                            invLine.quantity = item2("qty")
                            ' For example, a line total of 12.00 at qty 1.5 gives a unit price of
                            ' 8.00.
                            invLine.unitprice_inc = item2("line_total_inc") / item2("qty")
                        End If
                    End If
                Next

                ' The amount actually taken is tendered minus change: 50.00 tendered and 7.45
                ' change give 42.55.
                Dim totaltofield As Decimal = r("tendered_total") - r("change")
                ' With a total of 42.53, that gives 42.55 - 42.53 = 0.02 of rounding, which is set
                ' on the invoice before Process.
                Dim rounding As Decimal = r("tendered_total") - r("change") - r("total")
                invoice.rounding = rounding
                ' The cash amount is the full tendered sum, before change.
                invoice.amount_cash = r("tendered_total")

                Try
                    invoice.Process(Nothing, False)
                    Console.WriteLine("Invoice: {0}", invoice.invoiceno)
                    ' After Process, the document's own totalinc, due and change are compared with
                    ' the exported figures. A mismatch is logged and processing continues.
                    If invoice.totalinc <> r("total") Then
                        problem = String.Format("Invoice {2}: Total Differs: {0} vs {1}", invoice.totalinc, r("total"), invoice.invoiceno)
                        _problems.Add(problem)
                    End If
                    If invoice.due <> totaltofield Then
                        problem = String.Format("Invoice {2}: Due Differs: {0} vs {1}", invoice.due, totaltofield, invoice.invoiceno)
                        _problems.Add(problem)
                    End If
                    If invoice.change <> r("change") Then
                        problem = String.Format("Invoice {2}: Change Differs: {0} vs {1}", invoice.change, r("change"), invoice.invoiceno)
                        _problems.Add(problem)
                    End If
                Catch ex As Exception
                    problem = String.Format("Invoice could not be created {0}", ex.Message)
                    _problems.Add(problem)
                    _exceptions.Add(ex)
                End Try
            Else
                Dim creditnote As New Inv_Creditnote
                creditnote.Init(dd)
                creditnote.creditnotetype = "C"
                creditnote.creditnotedate = DateSerial(r("year"), r("month"), r("day"))
                creditnote.edit_date = New DateTime(r("year"), r("month"), r("day"), r("hour"), r("minute"), 1)

                Dim items As New List(Of Dictionary(Of String, Object))
                If key2Records.ContainsKey(r("lsn")) Then items = key2Records(r("lsn"))
                For Each item2 As Dictionary(Of String, Object) In items
                    ' Only refund rows become credit note lines.
                    If item2("trans_type") = 2 Then
                        ' Refund
                        Dim unit = dd.Load(Of melredor.Stock.Stock_Unit_Price)(CInt(item2("plu").Replace("""", "")))
                        ' The quantity of one passed here is overwritten just below.
                        Dim crLine As melredor.Invoice.Inv_Creditnote_Detail = creditnote.addLine(unit.stockno, unit.priceno, Decimal.One)
                        If item2("qty") = 0 Then
                            crLine.quantity = 1
                            crLine.unitprice_inc = item2("line_total_inc")
                        Else
                            crLine.quantity = item2("qty")
                            crLine.unitprice_inc = item2("line_total_inc") / item2("qty")
                        End If
                    End If
                Next

                Dim totaltofield As Decimal = r("tendered_total") - r("change")
                ' Refund figures are negative, so the sign is flipped: tendered -10.00 with change
                ' 0 gives an expected due of 10.00.
                totaltofield = totaltofield * -1
                ' This value is used here only to compare with the credit note's own rounding
                ' after Process.
                Dim rounding As Decimal = r("tendered_total") - r("change") - r("total")

                ' Abs turns the negative tendered refund into a positive cash amount.
                creditnote.amount_cash = Math.Abs(r("tendered_total"))

                Try
                    creditnote.Process(Nothing)
                    Console.WriteLine("Credit Note: {0}", creditnote.creditnoteno)
                    ' The exported refund total is negative, so it is negated before it is
                    ' compared with the credit note's totalinc.
                    If creditnote.totalinc <> r("total") * -1 Then
                        problem = String.Format("Credit Note {2}: Total Differs: {0} vs {1}", creditnote.totalinc, r("total"), creditnote.creditnoteno)
                        _problems.Add(problem)
                    End If
                    If creditnote.due <> totaltofield Then
                        problem = String.Format("Credit Note {2}: Due Differs: {0} vs {1}", creditnote.due, totaltofield, creditnote.creditnoteno)
                        _problems.Add(problem)
                    End If
                    If creditnote.rounding <> rounding Then
                        problem = String.Format("Credit Note {2}: Rounding Differs: {0} vs {1}", creditnote.rounding, rounding, creditnote.creditnoteno)
                        _problems.Add(problem)
                    End If

                Catch ex As Exception
                    problem = String.Format("Invoice could not be created {0}", ex.Message)
                    _problems.Add(problem)
                    _exceptions.Add(ex)
                End Try


            End If
        Next

    End Sub

    ''' <summary>
    ''' The files are written before the program starts, so it reads the fresh templates and CSVs.
    ''' </summary>
    Public Sub SendProducts()
        InputFileDef()
        FileDef()
        CommandFileProducts()
        RunProgram()
    End Sub

    Private Sub RunProgram()
        Dim run As String = Path.Combine(_path, "RT_COMMS.EXE")
        ' Start returns at once; the code neither waits for the program nor checks its exit code.
        System.Diagnostics.Process.Start(run, "")
    End Sub

    Private Sub FileDef()
        ' Each data file name is followed by its format line. These names must match the files
        ' CommandFileProducts writes.
        Dim xml As String = <tpl>
                                  // PLU Updates, Changes and Deletions
                                  products.csv
                                  CSV NO 1
                                  // Tax Rates
                                  product_taxes.csv
                                  CSV NO 1
                              </tpl>.Value
        xml = xml.Trim()


        Dim outfile As String = Path.Combine(_path, "filedef.ctl")
        File.WriteAllText(outfile, xml)
    End Sub

    Private Sub InputFileDef()
        ' Each code is followed by a record number and a 1-based CSV column. For example, 1240
        ' reads column 3, the description CommandFileProducts places third. Column 6 is not
        ' mapped. The W/N and 0/1 lines map CSV values for the field above them. #TR maps columns
        ' 2 to 4 of the tax-rate lines.
        Dim xml As String = <tpl>
                                  // Product Changes and Additions
                                  #A 1
                                  1006 1 2        // PLU Number
                                  1260 1 2        // PLU Number Description on Labels
                                  1240 1 3        // Description
                                  1055 1 4        // Price
                                  1051 1 5        // Weighed / Non-Weighed
                                       W 0          // Weighed
                                       N 1          // Non-Weighed
                                  1035 1 7        // Primary TAX Rate Reference
                                  1043 1 8        // Barcode Ref (format) 
                                  1047 1 9        // Barcode (on/off)
                                       0 0        // Barcode on
                                       1 1        // Barcode off
                                  1060 1 10       // Barcode Number
                                  1372 1 10       // Barcode Length
                                  1039 1 11	// Use by Days

                                  // ************************************************************************************************
                                  // Tax Rates
                                  // ************************************************************************************************

                                  #TR 51
                                  51011 1 2   // Tax Rate ID
                                  51030 1 3   // Tax Rate
                                  51031 1 4   // Tax Rate Description

                                   
                              </tpl>.Value
        xml = xml.Trim()

        Dim outfile As String = Path.Combine(_path, "input.tpl")
        File.WriteAllText(outfile, xml)
    End Sub

    Private Sub CommandFileProducts()
        Dim xml As String = <tpl>
                                  A,0000000000001,OLA TREAT NEOPOLITAN 5L,04000,N,1,1,8,0,,0,0
                                  A,0000000000002,HENTIES,05000,N,1,1,8,0,,0,0
                                  A,0003,STRAWBERRY RINGS,07200,W,1,1,3,1,,0,0
                                  A,0000000000004,BROCCOLI,01195,N,1,0,8,0,2100040000000,0,0                 
                              </tpl>.Value
        xml = xml.Trim()
        xml = ""


        Dim dd = melredor.Main.newMelreDorContext
        ' Only stock items flagged is_scaleitem are exported, one CSV line for each of their unit
        ' prices.
        Dim list As New MelreDorQuery(Of Stock.Stmaster)(dd)
        list.AddWhere("is_scaleitem", True)
        list.Run()

        Dim line As String
        Dim parts As New List(Of String)
        Dim taxrates As New HashSet(Of Integer)

        For Each item As Stock.Stmaster In list.List
            ' Units are loaded for each item before they are iterated.
            item.Units.Load(Nothing, False)
            For Each unit As Stock.Stock_Unit_Price In item.Units
                parts.Clear()
                parts.Add("A")
                ' Column 2, the PLU, is the unit price number that ParseTransactionFile loads back
                ' from item rows.
                parts.Add(unit.priceno)
                ' Commas become spaces so the comma-joined line keeps its column count. A missing
                ' description becomes empty.
                parts.Add(If(item.description1, "").Replace(",", " "))
                ' The tax-exclusive price is scaled by 100 into hundredths, so 12.50 is sent as
                ' 1250.
                parts.Add(unit.pr10_exc * 100)
                ' This matches the W/N mapping under code 1051 in input.tpl.
                parts.Add(If(item.is_scaleitem_weighted = False, "N", "W"))
                parts.Add(1)
                parts.Add(item.vatnosales)
                ' Columns 8 and 9 fill the barcode format and the barcode on/off flag, where 0
                ' means on in input.tpl.
                parts.Add(1)
                parts.Add(0)
                parts.Add(item.barcode)

                ' Columns 11 and 12, the first of which is mapped to use-by days.
                parts.Add(0)
                parts.Add(0)

                line = String.Join(",", parts.ToArray)
                ' Each product line ends with CRLF, and the whole text is written in one call
                ' below.
                xml += line & vbCrLf

            Next

            ' The HashSet keeps each tax rate number once, so each rate is exported only one time.
            taxrates.Add(item.vatnosales)
        Next

        Dim outfile As String = Path.Combine(_path, _productfile)
        File.WriteAllText(outfile, xml)


        ' Send across tax rates
        xml = ""
        For Each ratenum As Integer In taxrates
            ' Each line follows the #TR layout: tag, rate ID, rate, description.
            Dim rate As C_Vattable = dd.Load(Of C_Vattable)(ratenum)
            parts.Clear()
            parts.Add("TR")
            parts.Add(rate.vatno)
            parts.Add(rate.rate_per)
            parts.Add(rate.description)
            line = String.Join(",", parts.ToArray)
            xml += line & vbCrLf
        Next


        outfile = Path.Combine(_path, "product_taxes.csv")
        File.WriteAllText(outfile, xml)

    End Sub

End Class
