' Two fixed one-letter string codes naming credit note types: Cash and OnAccount.
Namespace Invoice
Public NotInheritable Class CreditNoteTypes
    Public Const Cash As String = "C"
    Public Const OnAccount As String = "A"
End Class
End Namespace
