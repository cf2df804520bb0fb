' Turns archived history invoices back into live invoice objects, and checks whether an invoice
' has a credit note. fromHistory copies the history header, then each history detail row, field by
' field through a dictionary into new objects bound to the same context. HasCreditNote goes from
' audit number to invoice number to credit notes.
Namespace Invoice
Public Class Inv_InvoiceStatic
    Public Shared Function fromHistory(ByVal ddx As MelreDorContext, ByVal invoiceno As Integer) As Inv_Invoice
        ' Load the history invoice
        Dim hinv = ddx.Load(Of melredor.History.Hs_Del_Inv_Invoice)(invoiceno)
        hinv.Details.Load()
        ' Convert it to a normal invoice by copying as a dictionary
        Dim h = hinv._ToDictionary()
        Dim inv As New Inv_Invoice
        inv.Init(ddx)
        ' Loading mode stays on while fields are set from the dictionary and the zero numbers are
        ' cleared.
        inv.__LoadingMode = True
        inv._FromDictionary(h)

        ' Gore-fix for jobcard no
        If (inv.jobcardno = 0) Then inv.jobcardno = Nothing
        ' A zero customer number is cleared the same way as the jobcard number.
        If (inv.custno = 0) Then inv.custno = Nothing
        inv.__LoadingMode = False
        ' Do the items
        Dim hitm As melredor.History.Hs_Del_Inv_Invoice_Detail
        For Each hitm In hinv.Details
            Dim i = hitm._ToDictionary()
            Dim itm As New Inv_Invoice_Detail
            itm.Init(ddx)
            itm.__LoadingMode = True
            itm._FromDictionary(i)
            itm.__LoadingMode = False
            inv.Details.Add(itm)
        Next
        Return inv
    End Function

    Public Shared Function HasCreditNote(ByVal ddx As melredor.MelreDorContext, ByVal auditno As Long) As Boolean
        ' Only the first invoice matching the audit number is checked, and no match gives False.
        Dim flist = ddx.AllWhereProp(Of Inv_Invoice)("auditno", auditno)
        If (flist.Count = 0) Then
            Return False
        End If
        Dim inv = flist(0)
        ' One credit note or more for that invoice number gives True.
        Dim cnotes = ddx.AllWhereProp(Of Inv_Creditnote)("invoiceno", inv.invoiceno)
        If cnotes.Count = 0 Then
            Return False
        End If
        Return True
    End Function

End Class
End Namespace
