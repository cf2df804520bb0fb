' Links a history invoice detail line to its parent invoice.
Namespace History
Partial Public Class Hs_Del_Inv_Invoice_Detail
    Inherits melredor.DD.History.Hs_Del_Inv_Invoice_Detail
    Implements IDetailObject(Of Hs_Del_Inv_Invoice)

    ''' <summary>
    ''' Copies the parent's invoiceno onto this line, which is the only link the line keeps.
    ''' </summary>
    Public Sub setParent(ob As Hs_Del_Inv_Invoice) Implements IDetailObject(Of Hs_Del_Inv_Invoice).setParent
        Me.invoiceno = ob.invoiceno
    End Sub

End Class
End Namespace
