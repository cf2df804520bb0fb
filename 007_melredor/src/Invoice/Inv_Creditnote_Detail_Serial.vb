' Serial numbers attached to a credit-note detail; setParent links each serial to its owning
' detail line.
Namespace Invoice
Public Class Inv_Creditnote_Detail_Serial
    Inherits DD.Invoice.Inv_Creditnote_Detail_Serial
    Implements IDetailObject(Of Inv_Creditnote_Detail)

    Public Sub setParent(ob As Inv_Creditnote_Detail) Implements IDetailObject(Of Inv_Creditnote_Detail).setParent
        Me.setCreditnotedetail(ob)
    End Sub

End Class
End Namespace
