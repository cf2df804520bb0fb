' Quote subclass for reports that adds a customer name and a customer record.
Imports melredor.Transaction
Imports melredor.DD.Quote

Namespace Quote.Report

#Region "DB bound classes"
    Public Class QuoteR
        Inherits Quote
        Public Property CustomerName As String
        Public Property Customer As melredor.Customer.Dbmaster
    End Class

#End Region

End Namespace
