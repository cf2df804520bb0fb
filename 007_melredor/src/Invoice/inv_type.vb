' Adds business logic to the till transaction, till number and invoice type data classes. A till
' transaction's payment split can be rewritten through the nested CashupChange. It checks that no
' cashup is recorded and that the total is unchanged, then writes the new split to the transaction
' and to each linked invoice, customer payment and credit note. Till numbers are resolved for a
' machine and user by trying existing tills, then employee links, then machine links, and finally
' by reusing or creating a till with no assignment. A property-change handler keeps each till tied
' to a machine or an employee and keeps its description in step.
Imports System.ComponentModel

Namespace Invoice

    Public Class Inv_Till_Transaction
        Inherits melredor.DD.Invoice.Inv_Till_Transaction

        ''' <summary>
        ''' Stamps the current time and the context's active user onto the transaction; it does not
        ''' save anything.
        ''' </summary>
        Public Sub Init(ddx As MelreDorContext)
            edit_datetime = Date.Now
            edit_userno = ddx.ActiveUserNo
        End Sub

        ''' <summary>
        ''' Sum of the five payment amounts. PerformCorrection compares it with the CashupChange
        ''' total, so a correction can only move money between payment methods: cash 50 plus card 30
        ''' gives 80, and a change to cash 20 plus credit card 60 also gives 80 and passes.
        ''' </summary>
        Public ReadOnly Property CashControlTotal As Decimal
            Get
                Return Me.amount_cash + Me.amount_cheque + Me.amount_debitcard + Me.amount_creditcard + Me.amount_other
            End Get
        End Property

        ''' <summary>
        ''' Holds the new per-method split for one till transaction; set the five fields, then call
        ''' PerformCorrection.
        ''' </summary>
        Public Class CashupChange

            Public Cash As Decimal
            Public Cheque As Decimal
            Public CreditCard As Decimal
            Public DebitCard As Decimal
            Public OtherCard As Decimal

            Public ReadOnly Property CashControlTotal As Decimal
                Get
                    Return Me.Cash + Me.Cheque + Me.CreditCard + Me.DebitCard + Me.OtherCard
                End Get
            End Property

            ''' <summary>
            ''' Saves the transaction first, then the invoice, customer payment and credit note,
            ''' each only when the transaction holds its number. A supplied invoice is updated as
            ''' given; otherwise it is loaded from the transaction. Both checks throw
            ''' InvalidBizException before any amount is changed.
            ''' </summary>
            Public Sub PerformCorrection(ddx As MelreDorContext, _tilltrans As Inv_Till_Transaction, Optional _inv As Inv_Invoice = Nothing)

                With Me

                    ' Once a cashup number is set, the transaction's amounts are treated as final.
                    If _tilltrans.cashupno.HasValue Then
                        Throw New InvalidBizException("Cashup Already Done")
                    End If

                    ' Exact Decimal comparison, so a difference of a single cent rejects the
                    ' correction.
                    If _tilltrans.CashControlTotal <> .CashControlTotal Then
                        Throw New InvalidBizException("Totals Do Not Match!")
                    End If

                    _tilltrans.amount_cash = .Cash
                    _tilltrans.amount_cheque = .Cheque
                    _tilltrans.amount_debitcard = .DebitCard
                    _tilltrans.amount_creditcard = .CreditCard
                    _tilltrans.amount_other = .OtherCard

                    ddx.Save(_tilltrans)

                    ' The three link checks are independent, so one transaction can update several
                    ' linked documents.
                    If _tilltrans.invoiceno.HasValue Then
                        If _inv Is Nothing Then
                            _tilltrans.loadInvoice(False, False)
                            _inv = _tilltrans.Invoice
                        End If
                        _inv.amount_cash = .Cash
                        _inv.amount_cheque = .Cheque
                        _inv.amount_debitcard = .DebitCard
                        _inv.amount_creditcard = .CreditCard
                        _inv.amount_other = .OtherCard
                        ddx.Save(_inv)
                    End If

                    If _tilltrans.dbpaymentno.HasValue Then
                        _tilltrans.loadDbpayment(False, False)
                        ' Inside this With block, bare names such as Cash still resolve to the
                        ' CashupChange fields, because they are unqualified members of the
                        ' enclosing class.
                        With _tilltrans.Dbpayment
                            .cashamount = Cash
                            .chequeamount = Cheque
                            .debitcardamount = DebitCard
                            .creditcardamount = CreditCard
                            .otheramount = OtherCard
                        End With
                        ddx.Save(_tilltrans.Dbpayment)
                    End If


                    If _tilltrans.creditnoteno.HasValue Then
                        _tilltrans.loadCreditnote(False, False)
                        With _tilltrans.Creditnote
                            .amount_cash = Cash
                            .amount_cheque = Cheque
                            .amount_debitcard = DebitCard
                            .amount_creditcard = CreditCard
                            .amount_other = OtherCard
                        End With
                        ddx.Save(_tilltrans.Creditnote)
                    End If


                End With
            End Sub

        End Class

    End Class

    Public Class Inv_Tillno
        Inherits melredor.DD.Invoice.Inv_Tillno

        ''' <summary>
        ''' Detail lists of machine and employee links keyed on the "tillno" column; they are
        ''' created in the constructor and loaded on demand by the string properties.
        ''' </summary>
        Public WithEvents LinkedMachines As MelreDorDetailBindingList(Of Inv_Tillno, Inv_Till_Machine)


        Public WithEvents LinkedEmployees As MelreDorDetailBindingList(Of Inv_Tillno, Inv_Till_Employee)


        Public Sub New()
            MyBase.New()
            LinkedMachines = New MelreDorDetailBindingList(Of Inv_Tillno, Inv_Till_Machine)("tillno", Me, Nothing)
            LinkedEmployees = New MelreDorDetailBindingList(Of Inv_Tillno, Inv_Till_Employee)("tillno", Me, Nothing)
        End Sub

        ''' <summary>
        ''' Comma-joined computer names of linked machines, skipping links with no machine number.
        ''' Every read reloads the list and each machine. Any exception gives an empty string
        ''' instead of propagating.
        ''' </summary>
        Public ReadOnly Property LinkedMachinesString As String
            Get
                Try
                    LinkedMachines.Load(Nothing, False)
                    Dim l As New List(Of String)
                    For Each item In LinkedMachines
                        If item.machineno.HasValue Then
                            item.loadMachine(False, False)
                            l.Add(item.Machine.computername)
                        End If
                    Next
                    Return String.Join(",", l)
                Catch ex As Exception
                    Return String.Empty
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as LinkedMachinesString, joining employee codes instead of computer names.
        ''' </summary>
        Public ReadOnly Property LinkedEmployeesString As String
            Get
                Try
                    LinkedEmployees.Load(Nothing, False)
                    Dim l As New List(Of String)
                    For Each item In LinkedEmployees
                        If item.employeeno.HasValue Then
                            item.loadEmployee(False, False)
                            l.Add(item.Employee.empcode)
                        End If
                    Next
                    Return String.Join(",", l)
                Catch ex As Exception
                    Return String.Empty
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Highest invoice number recorded for this till; any query failure returns Nothing instead
        ''' of throwing.
        ''' </summary>
        Public Function LastInvoiceNo() As Integer?
            Try
                Return _ddx.getSQLvalueInt("SELECT Max(InvoiceNo) As MaxInvNo FROM inv_invoice WHERE TILLNO = " & tillno)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Highest customer payment number for this till, with the same fallback to Nothing on
        ''' failure.
        ''' </summary>
        Public Function LastCustomerReceiptNo() As Integer?
            Try
                Return _ddx.getSQLvalueInt("SELECT Max(PAYMENTNO) As MaxInvNo FROM DBPAYMENT WHERE TILLNO = " & tillno)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns at the first hit. First it looks for a till whose machineno or employeeno
        ''' matches, taking the first row in descending employeeno order. Then it tries the lowest
        ''' till linked to the employee, then the lowest linked to the machine. Only when all three
        ''' find nothing does it assign and save a till.
        ''' </summary>
        Public Shared Function GetTillNo(ddx As MelreDorContext, machineno As Integer, employeeno As Integer) As Integer


            Dim qq = New MelreDorQuery(Of Inv_Tillno)(ddx)
            With qq.AddComplexWhere
                .add("machineno", machineno)
                .addOR("employeeno", employeeno)
            End With
            qq.AddOrderBy("employeeno desc")
            qq.Run()
            If qq.List.Count > 0 Then
                Return qq.List(0).tillno
            End If

            Dim qqme = New MelreDorQuery(Of Inv_Till_Employee)(ddx)
            qqme.AddWhere("employeeno", employeeno)
            qqme.AddOrderBy("tillno asc")
            qqme.Run()
            If qqme.List.Count > 0 Then
                Return qqme.List(0).tillno
            End If

            Dim qqm = New MelreDorQuery(Of Inv_Till_Machine)(ddx)
            qqm.AddWhere("machineno", machineno)
            qqm.AddOrderBy("tillno asc")
            qqm.Run()
            If qqm.List.Count > 0 Then
                Return qqm.List(0).tillno
            End If

            'create a new tillno 
            Dim qq2 = New MelreDorQuery(Of Inv_Tillno)(ddx)
            ' Tills with neither machine nor employee are reused, lowest number first, before a
            ' new row is created.
            qq2.AddWhere("machineno", Nothing)
            qq2.AddWhere("employeeno", Nothing)
            qq2.AddOrderBy("tillno asc")
            qq2.Run(1, 1)
            Dim tillno As Inv_Tillno
            If qq2.List.Count = 0 Then
                tillno = New Inv_Tillno
            Else
                tillno = qq2.List(0)
            End If
            ' A new or reused object gets the context here before its machine and description are
            ' set and it is saved.
            tillno._ddx = ddx
            tillno.machineno = machineno
            tillno.till_description = AppCore.Utils.ClientMachineName

            ' The save runs inside a BeginSave/EndSave pair, and tillno is read after EndSave, so
            ' the returned value is the one the save left on the object.
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(tillno)
            ddx.EndSave(False)
            Return tillno.tillno

        End Function

        ''' <summary>
        ''' Uses the application's machine number and the context's active user.
        ''' </summary>
        Public Shared Function GetTillNoForActiveUserOrMachine(ddx As MelreDorContext) As Integer
            Return GetTillNo(ddx, ddx.Application.machineno, ddx.ActiveUserNo)
        End Function

#Disable Warning BC40005
        ''' <summary>
        ''' Makes the machine and employee assignments exclusive: setting one clears the other, and
        ''' clearing either clears till_description. The other assignment is cleared before the new
        ''' description is written, so a nested clear cannot wipe it. An employee till's description
        ''' reads "DisplayName [empcode]".
        ''' </summary>
        Private Sub Inv_Tillno_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
            If e.PropertyName = "machineno" Then
                If Me.machineno.HasValue Then
                    loadMachine(False, False)
                    Me.employeeno = Nothing
                    till_description = Me.Machine.computername
                Else
                    till_description = Nothing
                End If
            End If
            If e.PropertyName = "employeeno" Then
                If Me.employeeno.HasValue Then
                    Me.machineno = Nothing
                    loadEmployee(False, False)
                    ' If no employee is loaded, the description keeps its previous value.
                    If Me.Employee IsNot Nothing Then
                        till_description = String.Format("{0} [{1}]", Me.Employee.DisplayName, Me.Employee.empcode)
                    End If
                Else
                    till_description = Nothing
                End If

            End If
        End Sub
#Enable Warning BC40005

        ''' <summary>
        ''' Clears descriptions on tills that have neither machine nor employee, matching what the
        ''' handler does when an assignment is removed; GetTillNo reuses such tills.
        ''' </summary>
        Public Shared Sub Maintenance(ddx As MelreDorContext)

            ddx.runSQL("UPDATE Inv_Tillno SET till_description=null WHERE machineno is null AND employeeno is null")


        End Sub

    End Class

    ''' <summary>
    ''' Adds no members to the base type.
    ''' </summary>
    Public Class Inv_Type
        Inherits melredor.DD.Invoice.Inv_Type

    End Class

End Namespace
