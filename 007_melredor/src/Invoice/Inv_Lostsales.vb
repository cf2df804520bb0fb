' Prepares a lost-sale record for the active user, dated today.
Namespace Invoice
    Public Class Inv_Lostsales
        Inherits melredor.DD.Invoice.Inv_Lostsales

        Public Sub Init(ddx As MelreDorContext)
            Me._ddx = ddx
            Me.employeeno = ddx.ActiveUser.empno
            Me.datum = Date.Today
        End Sub
    End Class
End Namespace
