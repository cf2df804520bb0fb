' Gift voucher transaction; its amounts are summed into the voucher's balance.
Namespace Invoice
Public Class Inv_Gift_Voucher_Transaction
    Inherits DD.Invoice.Inv_Gift_Voucher_Transaction
End Class
End Namespace
