' Builds the invoice data task. The query covers invoices, optionally limited by invoice date, and
' a pass over each invoice fills a missing due date and sets the paid flag by invoice type.
' ForDateRange sets the range before the base class builds the query.
Namespace Invoice
Public Class InvoiceTask
    Inherits DataTask(Of Inv_Invoice)

    Public DateRangeBegin As Date? = Nothing
    Public DateRangeEnd As Date? = Nothing


    Public Shared Function ForDateRange(fromdate As Date?, todate As Date?) As InvoiceTask
        Dim t As New InvoiceTask
        t.DateRangeBegin = fromdate
        t.DateRangeEnd = todate
        Return t
    End Function

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Invoice"
        End Get
    End Property

    Protected Overrides Function CreateMelreDorQuery(ddx As MelreDorContext) As MelreDorQuery(Of Inv_Invoice)
        Dim q = MyBase.CreateMelreDorQuery(ddx)

        ' Either bound alone turns the filter on, and an unset bound is passed through as Nothing.
        If DateRangeBegin IsNot Nothing Or DateRangeEnd IsNot Nothing Then
            q.AddWhereBetweenDates("invoicedate", DateRangeBegin, DateRangeEnd)
        End If


        Return q
    End Function

    Protected Overrides Sub Process(ob As Inv_Invoice, ddx As MelreDorContext)
        If ob.invoicetype = "C" Then
            ob.is_paid = True
            If ob.due_date Is Nothing Then
                ob.due_date = ob.invoicedate
            End If
        ElseIf ob.invoicetype = "A" Then
            If ob.amount_onaccount = 0 Then
                If ob.due_date Is Nothing Then
                    ob.due_date = ob.invoicedate
                End If
                ob.is_paid = True
            Else
                ' A nonzero on-account amount marks the invoice unpaid only when the due date was
                ' empty. If a due date was already set, is_paid is left as it was.
                If ob.due_date Is Nothing Then
                    ob.due_date = ob.invoicedate
                    ob.is_paid = False
                End If
            End If
        End If
    End Sub

End Class
End Namespace
