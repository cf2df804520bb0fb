' Gives the history invoice a list of detail lines linked to it through INVOICENO.
Namespace History
Partial Public Class Hs_Del_Inv_Invoice
    Inherits melredor.DD.History.Hs_Del_Inv_Invoice

    Public WithEvents Details As MelreDorDetailBindingList(Of Hs_Del_Inv_Invoice, Hs_Del_Inv_Invoice_Detail)

    Public Sub New()
        ' Built in the constructor, so every instance starts with its own list.
        Me.Details = New MelreDorDetailBindingList(Of Hs_Del_Inv_Invoice, Hs_Del_Inv_Invoice_Detail)("INVOICENO", Me, "orderer")
    End Sub

End Class
End Namespace
