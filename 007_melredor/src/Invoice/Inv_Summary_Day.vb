' Daily invoice summary type, adding nothing to its generated base.
Namespace Invoice

Public Class Inv_Summary_Day
    Inherits DD.Invoice.Inv_Summary_Day
End Class
End Namespace
