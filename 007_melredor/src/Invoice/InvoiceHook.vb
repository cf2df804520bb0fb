Imports libmelredor
Namespace Invoice
    ''' <summary>
    ''' Cancel and IsValid receive no MelreDorContext, unlike the other two members.
    ''' </summary>
    Public Interface InvoiceHook
        Sub InvoiceProcess(ddx As MelreDorContext, invoice As Inv_Invoice)
        Sub Cancel(invoice As Inv_Invoice)
        Sub LineDelete(ddx As MelreDorContext, line As Inv_Invoice_Detail)
        Function IsValid(invoice As Inv_Invoice) As Boolean
    End Interface
End Namespace
