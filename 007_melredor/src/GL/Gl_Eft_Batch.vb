' Builds a batch of EFT collections from customers and turns it into bank-upload files and ledger
' postings. Init sets the action date, branch and bank GL account. Populate then fills Detail with
' one line per customer whose amount is positive, taking that amount from the age analysis or from
' recurring invoices. Each Export method first saves the batch and its lines with is_completed
' cleared, writes its file, then saves again with is_completed set, so a failure while writing
' leaves the batch marked incomplete. Process posts the batch to customer and GL ledgers in one
' save that is rolled back on error. The other methods use the context in _ddx, which Init stores.
Imports System.Text
Imports melredor.Invoice
Imports melredor.Common
Imports AppCore.Utils
Imports System.IO
Namespace GL
Public Class Gl_Eft_Batch
    Inherits DD.GL.Gl_Eft_Batch

        Public Sub New()
            ' Links the detail lines to this batch through the "eftbatchno" key.
            Me.Detail = New MelreDorDetailBindingList(Of Gl_Eft_Batch, Gl_Eft_Batch_Detail)("eftbatchno", Me, Nothing)
        End Sub

        ''' <summary>
        ''' Holds the batch's lines. Populate, every export, Total and Process all walk this list,
        ''' and the exports and Process save it.
        ''' </summary>
        Public WithEvents Detail As MelreDorDetailBindingList(Of Gl_Eft_Batch, Gl_Eft_Batch_Detail)

        ''' <summary>
        ''' Prepares a new batch and must run before the other methods, because they use the stored
        ''' context. The action date defaults to three days after today.
        ''' </summary>
        Sub Init(ByVal ddx As MelreDorContext)
            Me._ddx = ddx
            Me.action_date = Date.Today + New TimeSpan(3, 0, 0, 0)
            setBranch(ddx.DefaultBranch)
            Me.bank_glaccountno = ddx.Config.GL_Bank
            Detail.NewMaster()
        End Sub
        ''' <summary>
        ''' Returns the b_total of the customer's age analysis, run as at action_date. Populate and
        ''' PopulateNC keep a line only when this value is above zero.
        ''' </summary>
        Public Function AmountFromAgeAnalysis(custno As Integer) As Decimal
            Dim result As Decimal = 0
            Dim analysis = Customer.DbMasterExtended.AgeAnalysis(_ddx, custno, action_date, Nothing, True)
            result = analysis.b_total
            Return result
        End Function

        ''' <summary>
        ''' Sums totalinc over the customer's recurring invoices whose END_DATE condition matches
        ''' (on or after action_date, widened by OrValue(Nothing)). The two optional date filters
        ''' narrow this further. For example, invoices of 100 and 50 with only the first matching
        ''' PopulateFilterRecurringNextInvoiceDate give 100.
        ''' </summary>
        Public Function AmountFromRecurInvoice(custno As Integer) As Decimal
            Dim result As Decimal = 0
            Dim rinvq = New MelreDorQuery(Of Inv_Recur_Invoice)(_ddx)
            rinvq.AddWhere("custno", custno)
            rinvq.AddWhere("END_DATE", ">=", action_date).OrValue(Nothing)
            rinvq.Run()
            result = 0
            For Each ri In rinvq.List
                ' When a filter is set, an invoice with no date in that field is skipped rather
                ' than counted.
                If PopulateFilterRecurringLastInvoiceDate.HasValue Then
                    If ri.last_invoice_date Is Nothing Then Continue For
                    If Not ri.last_invoice_date = PopulateFilterRecurringLastInvoiceDate.Value Then Continue For
                End If
                If PopulateFilterRecurringNextInvoiceDate.HasValue Then
                    If ri.next_date Is Nothing Then Continue For
                    If Not ri.next_date = PopulateFilterRecurringNextInvoiceDate.Value Then Continue For
                End If
                result += ri.totalinc
            Next
            Return result
        End Function

        ''' <summary>
        ''' Handles Populate's "agenc" method. It fills Detail from age-analysis amounts for all
        ''' customers, or only those of the chosen account manager. Unlike the default path, it
        ''' neither requires has_dtorder nor checks bank details, so it always returns True.
        ''' </summary>
        Private Function PopulateNC(Optional cb As Action(Of String) = Nothing) As Boolean
            ' A no-op callback lets the progress calls below run unguarded.
            If cb Is Nothing Then cb = (Sub(m) Return)

            cb("Getting Customer List")
            Dim cust_query = New MelreDorQuery(Of Customer.Dbmaster)(_ddx)
            If PopulateFilterAccountManagerNo IsNot Nothing Then
                cust_query.AddWhere("CLERKNO_EMPNO", PopulateFilterAccountManagerNo.Value)
            End If
            cust_query.Run()
            Dim totalamount As Decimal = 0
            cb("Delete Existing Detail")
            ' Existing lines are removed before refilling, so repeated Populate calls replace the
            ' list instead of adding to it.
            Detail.DeleteAll(_ddx)
            Dim success = True
            Dim custCount = cust_query.List.Count
            Dim i As Integer = 0
            For Each cust In cust_query.List
                i += 1
                cb(String.Format("Customer {0} of {1}", i, custCount))
                totalamount = AmountFromAgeAnalysis(cust.custno)
                If totalamount > 0 Then
                    Dim detail_line = New Gl_Eft_Batch_Detail
                    detail_line._ddx = _ddx
                    detail_line.setCust(cust)
                    detail_line.setEftbatch(Me)
                    detail_line.amount = totalamount
                    Detail.Add(detail_line)
                End If
            Next
            Return success
        End Function
        ''' <summary>
        ''' Handles Populate's "rinvnc" method. It does the same as PopulateNC, but takes the amount
        ''' from AmountFromRecurInvoice, so the recurring-invoice filters apply.
        ''' </summary>
        Private Function PopulateRinvNC(Optional cb As Action(Of String) = Nothing) As Boolean
            If cb Is Nothing Then cb = (Sub(m) Return)

            cb("Getting Customer List")
            Dim cust_query = New MelreDorQuery(Of Customer.Dbmaster)(_ddx)
            If PopulateFilterAccountManagerNo IsNot Nothing Then
                cust_query.AddWhere("CLERKNO_EMPNO", PopulateFilterAccountManagerNo.Value)
            End If
            cust_query.Run()
            Dim totalamount As Decimal = 0
            cb("Delete Existing Detail")
            Detail.DeleteAll(_ddx)
            Dim success = True
            Dim custCount = cust_query.List.Count
            Dim i As Integer = 0
            For Each cust In cust_query.List
                i += 1
                cb(String.Format("Customer {0} of {1}", i, custCount))
                totalamount = AmountFromRecurInvoice(cust.custno)
                If totalamount > 0 Then
                    Dim detail_line = New Gl_Eft_Batch_Detail
                    detail_line._ddx = _ddx
                    detail_line.setCust(cust)
                    detail_line.setEftbatch(Me)
                    detail_line.amount = totalamount
                    Detail.Add(detail_line)
                End If
            Next
            Return success
        End Function

        ''' <summary>
        ''' Optional filters read by AmountFromRecurInvoice. When left as Nothing, the date is not
        ''' checked.
        ''' </summary>
        Public Property PopulateFilterRecurringLastInvoiceDate As Date?
        Public Property PopulateFilterRecurringNextInvoiceDate As Date?
        ''' <summary>
        ''' When set, limits every Populate path to customers whose CLERKNO_EMPNO matches.
        ''' </summary>
        Public Property PopulateFilterAccountManagerNo As Integer?

        ''' <summary>
        ''' Chooses how to fill Detail. "agenc" and "rinvnc" go to the variants without checks. Any
        ''' other value takes customers with has_dtorder set and uses the age analysis for "age" and
        ''' recurring invoices for anything else. The callback receives progress text.
        ''' </summary>
        Public Function Populate(ByVal method As String, Optional cb As Action(Of String) = Nothing) As Boolean
            If cb Is Nothing Then cb = (Sub(m) Return)

            If method = "agenc" Then Return PopulateNC(cb)

            If method = "rinvnc" Then Return PopulateRinvNC(cb)

            cb("Getting Customer List")
            Dim cust_query = New MelreDorQuery(Of Customer.Dbmaster)(_ddx)
            cust_query.AddWhere("has_dtorder", True)
            If PopulateFilterAccountManagerNo IsNot Nothing Then
                cust_query.AddWhere("CLERKNO_EMPNO", PopulateFilterAccountManagerNo.Value)
            End If
            cust_query.Run()
            Dim totalamount As Decimal = 0
            cb("Delete Existing Detail")
            Detail.DeleteAll(_ddx)
            Dim success = True
            Dim custCount = cust_query.List.Count
            Dim i As Integer = 0
            For Each cust In cust_query.List
                i += 1
                cb(String.Format("Customer {0} of {1}", i, custCount))
                If method = "age" Then
                    totalamount = AmountFromAgeAnalysis(cust.custno)
                Else
                    totalamount = AmountFromRecurInvoice(cust.custno)
                End If

                ' Zero or negative amounts are skipped without affecting the result.
                If totalamount <= 0 Then
                    Continue For
                End If
                ' A customer with a positive amount but bad bank details gets no line. The loop
                ' continues, but the method returns False so the caller can report that some
                ' customers were left out.
                If cust.BankDetailsCorrect Then
                    Dim detail_line = New Gl_Eft_Batch_Detail
                    detail_line._ddx = _ddx
                    detail_line.setCust(cust)
                    detail_line.setEftbatch(Me)
                    detail_line.amount = totalamount
                    Detail.Add(detail_line)
                Else
                    success = False
                End If


            Next

            Return success
        End Function


        Private Function csv_delim(ob As Object, length As Integer) As String
            Return ""
        End Function

        ''' <summary>
        ''' Builds one CSV row by stripping double quotes from each value and wrapping it in quotes.
        ''' Nothing becomes an empty field. For example, the values A"B and Nothing give "AB","".
        ''' </summary>
        Private Function csv_linegen(vals As List(Of String)) As String
            Dim result As String
            Dim items As New List(Of String)

            For Each v As String In vals
                If v Is Nothing Then v = ""
                v = v.Replace("""", "")
                v = String.Format("""{0}""", v)
                items.Add(v)
            Next

            result = String.Join(",", items.ToArray)
            Return result
        End Function

        ''' <summary>
        ''' Keeps only letters, digits and spaces, so punctuation cannot break the fixed-width and
        ''' CSV fields. For example, "O'Neil &amp; Co." becomes "ONeil  Co". Nothing gives an empty
        ''' string.
        ''' </summary>
        Private Function SanitizeString(s As String) As String
            If s Is Nothing Then s = ""
            Dim r As New StringBuilder
            Dim c As Char
            For Each c In s
                If Char.IsLetterOrDigit(c) Or c = " " Then
                    r.Append(c)
                End If
            Next
            Return r.ToString
        End Function

        ''' <summary>
        ''' Writes the ExportNetcash text file in four parts: a credentials header, a batch line,
        ''' one line per detail and an end line with the total in cents. It returns the full path of
        ''' the file.
        ''' </summary>
        Public Function ExportNetcash(foldername As String) As String
            ' The credentials are checked before anything is saved or written, so missing
            ' configuration changes nothing.
            If String.IsNullOrEmpty(_ddx.Config.getConfigStr("eft.netcash.username", True)) Then Throw New InvalidBizException("Netcash Username not filled in")
            If String.IsNullOrEmpty(_ddx.Config.getConfigStr("eft.netcash.password", True)) Then Throw New InvalidBizException("Netcash Password not filled in")
            If String.IsNullOrEmpty(_ddx.Config.getConfigStr("eft.netcash.pin", True)) Then Throw New InvalidBizException("Netcash PIN not filled in")

            If Detail.Count = 0 Then Throw New InvalidBizException("Nothing to export - click Populate")
            _ddx.BeginSave(False, False, Nothing, Nothing)
            Me.is_completed = False
            _ddx.Save(Me)
            Me.Detail.Save(_ddx)
            _ddx.EndSave(False)

            ' Format index 1 is the date and index 0 the batch number. Batch 42 gives
            ' "Batch_yyyy_MM_dd_42", using the action date.
            Dim batch_descr = String.Format("Batch_{1}_{0}", eftbatchno, action_date.Value.ToString("yyyy_MM_dd"))
            Dim filename = Path.Combine(foldername, String.Format("Netcash_{0}.txt", batch_descr))

            Using f As StreamWriter = File.CreateText(filename)
                Dim linebuf As List(Of String) = New List(Of String)
                linebuf.Add(Left(_ddx.Config.getConfigStr("eft.netcash.username", True), 50))
                linebuf.Add(Left(_ddx.Config.getConfigStr("eft.netcash.password", True), 50))
                linebuf.Add(Left(_ddx.Config.getConfigStr("eft.netcash.pin", True), 6))
                linebuf.Add(Left("B", 1))
                linebuf.Add(Left("1", 1))
                linebuf.Add(Left("1", 1))
                f.WriteLine(csv_linegen(linebuf))
                linebuf.Clear()
                linebuf.Add(Left(batch_descr, 50))
                linebuf.Add(Left(action_date.Value.ToString("yyyy/MM/dd"), 10))
                f.WriteLine(csv_linegen(linebuf))
                For Each d In Detail
                    linebuf.Clear()
                    d.loadCust(False, False)
                    Dim c = d.Cust
                    c.CreditApplication.Load(_ddx, False)
                    Dim ca = c.CreditApplication.Other
                    ca.loadBankbranch(False, False)
                    Dim bb = ca.Bankbranch
                    ' Throws partway through the file. The batch stays with is_completed False,
                    ' and the file keeps the lines already written.
                    If Not c.BankDetailsCorrect Then Throw New InvalidBizException(String.Format("Customer {0} has missing bank details", c.dbcode))
                    Dim iAccountType As Integer
                    ' Savings maps to 1, cheque to 2 and any other type to 3. ExportSagePay swaps
                    ' the first two codes.
                    If ca.bankaccounttypeno = C_Bankaccountype.Savings(_ddx).banktypeno Then
                        iAccountType = 1
                    Else
                        If ca.bankaccounttypeno = C_Bankaccountype.Cheque(_ddx).banktypeno Then
                            iAccountType = 2
                        Else
                            iAccountType = 3
                        End If
                    End If
                    linebuf.Add(Left(SanitizeString(c.dbcode), 22))
                    linebuf.Add(Left(SanitizeString(c.name), 50))
                    ' The registered name is used when present, otherwise the trading name.
                    linebuf.Add(Left(SanitizeString(coalesce(c.nameregistered, c.name)), 50))
                    linebuf.Add(iAccountType)   'account type
                    linebuf.Add(Left(bb.branchcode, 6)) 'branch code
                    linebuf.Add(ca.bankacc)  'account number
                    ' The amount is sent in whole cents. For example, 123.45 becomes 12345. CInt
                    ' rounds a half cent to the nearest even value.
                    Dim amount_cents As Integer = CInt(d.amount * 100)
                    linebuf.Add(amount_cents) 'amount
                    linebuf.Add(amount_cents) 'amount 2
                    linebuf.Add(Left("", 100)) 'unknown
                    linebuf.Add(Left("", 50)) 'empty
                    linebuf.Add(Left("0", 16)) 'empty
                    linebuf.Add(Left("0", 2)) 'empty
                    linebuf.Add(Left("0", 4)) 'empty
                    linebuf.Add(Left("0", 1)) 'empty
                    linebuf.Add(Left("0", 1)) 'empty
                    linebuf.Add(Left("", 50)) 'empty
                    linebuf.Add(Left("", 50)) 'empty
                    linebuf.Add(Left("", 50)) 'empty
                    linebuf.Add(Left("", 20)) 'empty

                    f.WriteLine(csv_linegen(linebuf))
                Next
                linebuf.Clear()
                linebuf.Add(Left("##END##", 7))
                ' The end line carries Total in cents. Each detail either produced a line above or
                ' threw, so Total matches the sum of the line amounts.
                linebuf.Add(CInt(Total * 100).ToString)
                f.WriteLine(csv_linegen(linebuf))
                f.Close()
            End Using
            _ddx.BeginSave(False, False, Nothing, Nothing)
            Me.is_completed = True
            _ddx.Save(Me)
            _ddx.EndSave(False)
            Return filename
        End Function

        ''' <summary>
        ''' Writes a plain CSV with a header row and the code, name, registered name and amount of
        ''' each detail. It has no bank details or configuration checks.
        ''' </summary>
        Public Function ExportCSV(foldername As String) As String
            If Detail.Count = 0 Then Throw New InvalidBizException("Nothing to export - click Populate")
            _ddx.BeginSave(False, False, Nothing, Nothing)
            Me.is_completed = False
            _ddx.Save(Me)
            Me.Detail.Save(_ddx)
            _ddx.EndSave(False)

            Dim eftbatch_name = String.Format("Batch_{1}_{0}", eftbatchno, action_date.Value.ToString("yyyy_MM_dd"))
            Dim filename = Path.Combine(foldername, String.Format("EFT_{0}.csv", eftbatch_name))
            Using f As StreamWriter = File.CreateText(filename)
                Dim linebuf As List(Of String) = New List(Of String)
                linebuf.Add("customercode")
                linebuf.Add("name")
                linebuf.Add("namenote")
                linebuf.Add("amount")
                f.WriteLine(csv_linegen(linebuf))
                For Each d In Detail
                    linebuf.Clear()
                    d.loadCust(False, False)
                    Dim c = d.Cust
                    linebuf.Add(SanitizeString(c.dbcode))
                    linebuf.Add(SanitizeString(c.name))
                    linebuf.Add(SanitizeString(c.nameregistered))
                    linebuf.Add(d.amount)
                    f.WriteLine(csv_linegen(linebuf))
                Next
                f.Close()
            End Using
            _ddx.BeginSave(False, False, Nothing, Nothing)
            Me.is_completed = True
            _ddx.Save(Me)
            _ddx.EndSave(False)
            Return filename
        End Function

        ''' <summary>
        ''' Writes a worksheet named "SI" with one row per detail whose customer has a credit
        ''' application. Details without one are skipped without notice.
        ''' </summary>
        Public Function ExportSagePay(foldername As String) As String
            If Detail.Count = 0 Then Throw New InvalidBizException("Nothing to export - click Populate")
            _ddx.BeginSave(False, False, Nothing, Nothing)
            Me.is_completed = False
            _ddx.Save(Me)
            Me.Detail.Save(_ddx)
            _ddx.EndSave(False)
            Dim batch_name = String.Format("Batch_{1}_{0}", eftbatchno, action_date.Value.ToString("yyyy_MM_dd"))
            Dim filename = Path.Combine(foldername, String.Format("SagePay_{0}.xlsx", batch_name))
            ' Any earlier file with the same name is removed so the writer starts from an empty
            ' workbook.
            If File.Exists(filename) Then File.Delete(filename)
            Dim sw = New AppCore.XLSSheetWriter(filename)
            sw.SetActiveSheet("SI")
            sw.WriteRow("Account reference", "Account name", "Banking detail type", "Bank account name", "Bank account type", "Branch", "Expiry year", "Account number", "Debit amount")
            _ddx.BeginSave(False, False, Nothing, Nothing)
            For Each d In Detail
                Dim c = d.Cust
                c.CreditApplication.Load(_ddx, False)
                Dim ca = c.CreditApplication.Other
                If ca Is Nothing Then
                    Continue For
                End If
                ca.loadBankbranch(False, False)
                Dim bb = ca.Bankbranch
                Dim iAccountType As Integer
                ' Cheque maps to 1, savings to 2 and anything else to 3.
                If ca.bankaccounttypeno = C_Bankaccountype.Cheque(_ddx).banktypeno Then
                    iAccountType = 1
                Else
                    If ca.bankaccounttypeno = C_Bankaccountype.Savings(_ddx).banktypeno Then
                        iAccountType = 2
                    Else
                        iAccountType = 3
                    End If
                End If
                Dim o As New Dictionary(Of String, Object)
                o("Account reference") = SanitizeString(c.dbcode)
                o("Account name") = SanitizeString(c.name)
                o("Banking detail type") = 1  'account number
                o("Bank account name") = SanitizeString(coalesce(c.nameregistered, c.name))
                o("Bank account type") = iAccountType
                If bb Is Nothing Then
                    o("Branch") = Nothing
                Else
                    o("Branch") = SanitizeString(bb.branchcode)
                End If
                o("Expiry year") = Nothing
                o("Account number") = ca.bankacc
                o("Debit amount") = d.amount
                ' The row relies on o.Values enumerating in the order the keys were added, so that
                ' each value lines up under the header written above.
                sw.WriteRow(CType(o.Values, IEnumerable(Of Object)))
            Next
            _ddx.EndSave(False)
            sw.SaveAndClose()
            _ddx.BeginSave(False, False, Nothing, Nothing)
            Me.is_completed = True
            _ddx.Save(Me)
            _ddx.EndSave(False)
            Return filename
        End Function

        ''' <summary>
        ''' Returned by ExportACB: the path of the written file plus one notice for each customer
        ''' left out of the file.
        ''' </summary>
        Public Class ExportResult
            Public Filename As String
            Public Notices As List(Of String) = New List(Of String)
        End Class

        ''' <summary>
        ''' Builds the ACB file through gl_eft_batch_format_acb. It adds one transaction per detail
        ''' line that can be converted, then a single contra record. Lines that fail become notices,
        ''' so the export still completes.
        ''' </summary>
        Public Function ExportACB(foldername As String) As Gl_Eft_Batch.ExportResult
            If Detail.Count = 0 Then Throw New InvalidBizException("Nothing to export - click Populate")
            Dim result = New Gl_Eft_Batch.ExportResult()
            _ddx.BeginSave(False, False, Nothing, Nothing)
            Me.is_completed = False
            _ddx.Save(Me)
            Me.Detail.Save(_ddx)
            _ddx.EndSave(False)
            Dim batch_name = String.Format("Batch_{1}_{0}", eftbatchno, action_date.Value.ToString("yyyy_MM_dd"))
            Dim filename = Path.Combine(foldername, String.Format("ACB_{0}.txt", batch_name))

            Dim f As gl_eft_batch_format_acb.ACBFile = gl_eft_batch_format_acb.Create()
            f.PACS_User_Code = _ddx.Config.getConfigStr("eft.acb.usercode", True)

            f.NominatedAccountNumber = _ddx.Config.getConfigStr("eft.acb.nominated.account_number", True)
            f.NominatedBranchCode = _ddx.Config.getConfigStr("eft.acb.nominated.branchcode", True)
            f.NominatedAccountName = _ddx.Config.getConfigStr("eft.acb.nominated.account_name", True)
            f.ServiceType = _ddx.Config.getConfigStr("eft.acb.servicetype", True)


            Dim companycode = _ddx.Config.getConfigStr("eft.acb.companyshortname", True)
            Dim companycust = Me.reference_customer
            ' The batch's customer reference is required because it forms part of every
            ' transaction's account reference.
            If String.IsNullOrEmpty(companycust) Then
                Throw New InvalidBizException("Customer Reference Required")
            End If
            ' The company code is fixed at 10 characters and the customer reference at 14. "ABC"
            ' is padded with seven spaces, and longer values are cut. With the six-digit yyMMdd
            ' date, each ToAccountReference is 30 characters.
            If companycode.Length > 10 Then
                companycode = companycode.Substring(0, 10)
            Else
                companycode = companycode.PadRight(10, " "c)
            End If

            If companycust.Length > 14 Then
                companycust = companycust.Substring(0, 14)
            Else
                companycust = companycust.PadRight(14, " "c)
            End If

            Dim actiondate = action_date.Value.ToString("yyMMdd")
            Dim exportedTotal As Decimal = 0
            For Each d In Detail
                Dim c = d.Cust
                c.CreditApplication.Load(_ddx, False)
                Dim ca = c.CreditApplication.Other
                If ca Is Nothing Then
                    Continue For
                End If
                ca.loadBankbranch(False, False)
                Dim bb = ca.Bankbranch

                Dim accountType As gl_eft_batch_format_acb.AccountTypes
                Try
                    ' Cheque and unrecognised types both become CurrentCheque, and only savings is
                    ' mapped separately.
                    If ca.bankaccounttypeno = C_Bankaccountype.Cheque(_ddx).banktypeno Then
                        accountType = gl_eft_batch_format_acb.AccountTypes.CurrentCheque
                    Else
                        If ca.bankaccounttypeno = C_Bankaccountype.Savings(_ddx).banktypeno Then
                            accountType = gl_eft_batch_format_acb.AccountTypes.Savings
                        Else
                            accountType = gl_eft_batch_format_acb.AccountTypes.CurrentCheque
                        End If
                    End If


                    Dim t = New gl_eft_batch_format_acb.StandardTransactionRecord()
                    t.UserBranch = f.NominatedBranchCode
                    t.UserNominatedAccountNumber = f.NominatedAccountNumber
                    t.UserCode = f.PACS_User_Code
                    ' Both parses throw FormatException on non-digit text. Spaces are removed from
                    ' the account number first, so "123 456 789" parses to 123456789.
                    t.HomingRecipientBranch = Int32.Parse(bb.branchcode)
                    t.HomingRecipientAccountNumber = Long.Parse(ca.bankacc.Replace(" ", ""))
                    t.TypeofAccount = accountType
                    t.Amount = d.amount
                    t.ActionDate = action_date
                    t.ToAccountReference = String.Format("{0}{1}{2}", companycode, companycust, actiondate)
                    t.HomingRecipientAccountName = SanitizeString(coalesce(c.nameregistered, c.name))
                    t.NonStandardAccountNumber = 0
                    f.Transactions.Add(t)
                    exportedTotal += d.amount
                Catch ex As FormatException
                    result.Notices.Add(String.Format("{0}/{1} Could not export - Bank Account Number or Bank Branch Code could not be converted to number", c.dbcode, c.name))

                Catch ex As Exception
                    result.Notices.Add(String.Format("{0}/{1} Could not export - {2}", c.dbcode, c.name, ex.Message))
                End Try
            Next
            Dim c1 = New gl_eft_batch_format_acb.ContraRecord()
            ' The contra amount counts only the detail lines added as transactions above, leaving
            ' out lines skipped for having no credit application or for raising a notice.
            c1.Amount = exportedTotal
            c1.ActionDate = action_date
            c1.UserReference = String.Format("{0}CONTRA{1}", companycode, actiondate)
            f.ContraEntries.Add(c1)
            ' Headers and trailers are updated after all transactions and the contra are added, so
            ' they reflect the final contents before Generate renders the text.
            f.UpdateHeadersTrailers()
            File.WriteAllText(filename, f.Generate())
            _ddx.BeginSave(False, False, Nothing, Nothing)
            Me.is_completed = True
            _ddx.Save(Me)
            _ddx.EndSave(False)
            result.Filename = filename
            Return result
        End Function

        ''' <summary>
        ''' Sums the detail amounts again on every read, so it always reflects the current list.
        ''' Process reads it for both GL lines.
        ''' </summary>
        Public ReadOnly Property Total As Decimal
            Get
                Dim result As Decimal = 0
                For Each d In Detail
                    result = result + d.amount
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Clears earlier errors and requires a bank GL account, recording the error on that
        ''' column.
        ''' </summary>
        Public Overloads Function IsValid() As Boolean
            MyBase.ClearErrors()
            If Not Me.bank_glaccountno.HasValue Then SetColumnError("bank_glaccountno", "GL Account Required") : Return False
            Return True
        End Function


        ''' <summary>
        ''' Posts the batch. Each detail becomes a customer ledger credit and updates the customer's
        ''' last payment date. Then the bank GL account is debited and the debtor control account
        ''' credited, each with Total, so the GL entries balance. Everything shares one audit number
        ''' and save.
        ''' </summary>
        Public Sub Process()
            If Not IsValid() Then Throw New InvalidBizException(Me.Error)

            Try
                _ddx.BeginSave(False, False, Nothing, Nothing)
                ' One audit number ties every posting of this batch together.
                Dim auditno As Int64 = _ddx.getAuditNo(Nothing)
                Me.auditno = auditno


                Dim dbd As Customer.Dbdetail
                For Each eftDetail In Me.Detail
                    dbd = New Customer.Dbdetail
                    dbd._ddx = _ddx
                    dbd.custno = eftDetail.custno
                    dbd.credit = eftDetail.amount
                    dbd.auditno = auditno
                    dbd.branchno = _ddx.DefaultBranchNo
                    dbd.clerkno = _ddx.ActiveUserNo
                    dbd.dbdate = action_date
                    dbd.module_ = "EFT"
                    dbd.docrefno = eftbatchno
                    ' This assignment replaces the default branch set above, so the batch's branch
                    ' is what is saved.
                    dbd.branchno = branchno
                    _ddx.Save(dbd)
                    eftDetail.loadCust(False, False)
                    eftDetail.Cust.datelastpayment = action_date
                    _ddx.Save(eftDetail.Cust)
                Next

                Dim tgl As New Gldetail
                tgl._ddx = _ddx
                tgl.accountno = bank_glaccountno
                tgl.debit = Total
                tgl.auditno = auditno
                tgl.module_ = "EFT"
                tgl.gldate = action_date
                tgl.description = "EFT Batch"
                tgl.reference = tgl.description
                tgl.docrefno = eftbatchno
                tgl.branchno = branchno
                _ddx.Save(tgl)

                Dim dbctrl As New Gldetail
                dbctrl._ddx = _ddx
                ' The credit side goes to the account number held in the "gl.acc.dbcontrol"
                ' setting.
                dbctrl.accountno = _ddx.Config.getConfigInt("gl.acc.dbcontrol")
                dbctrl.auditno = auditno
                dbctrl.gldate = action_date
                dbctrl.credit = Total
                dbctrl.module_ = "EFT"
                dbctrl.description = "EFT Batch"
                dbctrl.reference = dbctrl.description
                dbctrl.docrefno = eftbatchno
                dbctrl.branchno = branchno
                _ddx.Save(dbctrl)

                Me.is_processed = True
                _ddx.Save(Me)
                Me.Detail.Save(_ddx)
                _ddx.EndSave(False)
            Catch ex As Exception
                ' Any failure undoes the whole posting and clears the audit number before
                ' rethrowing, so the batch does not point to postings that were never kept.
                _ddx.RollbackTransaction()
                Me.auditno = 0
                Throw
            End Try

        End Sub

    End Class

End Namespace
