' Invoice type codes: cash, on account and internal.
Namespace Invoice
Public NotInheritable Class InvoiceTypes
    Public Const Cash = "C"
    Public Const OnAccount = "A"
    Public Const Internal = "I"

End Class
End Namespace
