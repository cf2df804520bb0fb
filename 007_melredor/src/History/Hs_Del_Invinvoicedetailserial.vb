Namespace History
Partial Public Class Hs_Del_Invinvoicedetailserial
    Inherits melredor.DD.History.Hs_Del_Invinvoicedetailserial


End Class
End Namespace
