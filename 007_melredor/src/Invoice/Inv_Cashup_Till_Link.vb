' Makes the base link class usable through IDetailObject, whose setParent hands the parent
' Inv_Cashup_Till straight to the inherited setCashuptill.
Namespace Invoice

    Public Class Inv_Cashup_Till_Link
        Inherits DD.Invoice.Inv_Cashup_Till_Link
        Implements IDetailObject(Of Inv_Cashup_Till)
        Public Sub setParent(ob As Inv_Cashup_Till) Implements IDetailObject(Of Inv_Cashup_Till).setParent
            Me.setCashuptill(ob)
        End Sub
    End Class

End Namespace
