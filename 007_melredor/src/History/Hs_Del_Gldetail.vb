Namespace History
Partial Public Class Hs_Del_Gldetail
    Inherits melredor.DD.History.Hs_Del_Gldetail

End Class
End Namespace
