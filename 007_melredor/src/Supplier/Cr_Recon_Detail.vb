' Reconciliation detail entity adding nothing beyond its generated base.
Namespace Supplier
Public Class Cr_Recon_Detail
    Inherits melredor.DD.Supplier.Cr_Recon_Detail

End Class
End Namespace
