Namespace History
Partial Public Class Hs_Del_C_Audit_Trail
    Inherits melredor.DD.History.Hs_Del_C_Audit_Trail

End Class
End Namespace
