' Init attaches the context and stamps today's date and the active user.
Namespace Customer
Public Class Db_Service_Feedback : Inherits DD.Customer.Db_Service_Feedback

    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        datum = Date.Today
        employeeno = ddx.ActiveUserNo
    End Sub

End Class
End Namespace
