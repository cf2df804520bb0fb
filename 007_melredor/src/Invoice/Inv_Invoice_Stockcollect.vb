' Records a stock collection against an invoice and adds the collected quantities onto the invoice
' lines. `InitFromInvoice` prepares one line per invoice line. `Process` then saves the collected
' amounts in a single save batch and marks whether the whole invoice has now been collected.
Namespace Invoice
    Public Class Inv_Invoice_Stockcollect
        Inherits melredor.DD.Invoice.Inv_Invoice_Stockcollect

        Public Property Details As propInv_Invoice_Stockcollect_Detail

        Public Sub New()
            MyBase.New()
            Me.Details = New propInv_Invoice_Stockcollect_Detail(Me)
        End Sub

        Public Sub InitFromInvoice(ddx As MelreDorContext, inv As Inv_Invoice)
            Me._ddx = ddx
            Me.datum = Date.Now
            Me.setInvoice(inv)
            ' Resets the detail list's master before adding lines, each starting with nothing
            ' collected.
            Me.Details.NewMaster()
            inv.Details.Load()
            For Each d As Inv_Invoice_Detail In inv.Details
                Dim i As New Inv_Invoice_Stockcollect_Detail
                i.setInv_Invoice_Detail(d)
                i.quantity_collected = 0
                Me.Details.Add(i)
            Next
            Me.empno = ddx.ActiveUserNo
        End Sub

        Public Sub Process(ddx As MelreDorContext)
            Dim noQtyCollected As Boolean = True
            For Each l As Inv_Invoice_Stockcollect_Detail In Details
                If l.quantity_collected <> 0 Then
                    noQtyCollected = False
                End If
            Next

            ' Nothing is saved when every line still shows zero collected.
            If noQtyCollected Then Exit Sub

            ddx.BeginSave()
            For Each l As Inv_Invoice_Stockcollect_Detail In Details
                Dim n As Inv_Invoice_Detail = l.Inv_Invoice_Detail
                ' Adds to the line's running total, so several collections against the same
                ' invoice accumulate.
                n.quantity_collected += l.quantity_collected
                ddx.Save(n)
            Next


            Dim alldone As Boolean = True
            'finally let's check whether the whole invoice has been collected and set the flag
            Me.loadInvoice()
            Me.Invoice.Details.Load(ddx)
            For Each d As Inv_Invoice_Detail In Me.Invoice.Details
                ' A line counts as done when collected plus credit-noted reaches its quantity. For
                ' example, quantity 5 with 3 collected and 2 credit-noted is complete.
                If d.quantity_collected + d.quantity_creditnoted < d.quantity Then
                    alldone = False
                End If
            Next
            Me.Invoice.is_stock_collected = alldone
            ddx.Save(Me.Invoice)


            Me.empno = ddx.ActiveUserNo
            ddx.Save(Me)
            Me.Details.Save(ddx)

            ddx.EndSave(False)

        End Sub

        ReadOnly Property Signature_SignedBy As String
            Get
                ' Returns Nothing when there is no signature, and "ERR" when the stored signature
                ' cannot be parsed.
                If String.IsNullOrEmpty(Me.signature_data) Then Return Nothing
                Try
                    Dim sig As App.Signature = App.Signature.FromStorageString(Me.signature_data)
                    Return sig.signedby
                Catch ex As Exception
                    Return "ERR"
                End Try
            End Get
        End Property

        ReadOnly Property EmpCode As String
            Get
                ' Needs both an employee number and a context, because the employee is loaded
                ' lazily.
                If Me.empno Is Nothing OrElse Me._ddx Is Nothing Then
                    Return Nothing
                End If
                Me.loadEmp()
                Return Me.Emp.empcode
            End Get
        End Property
    End Class
End Namespace
