Imports Microsoft.SqlServer
Imports melredor.sharedfuncs

Namespace DD.History

Partial Public Class Hs_Del_Inv_Invoice
    Inherits DDbase

End Class
End Namespace
