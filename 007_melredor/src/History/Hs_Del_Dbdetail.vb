Namespace History
Partial Public Class Hs_Del_Dbdetail
    Inherits melredor.DD.History.Hs_Del_Dbdetail

End Class
End Namespace
