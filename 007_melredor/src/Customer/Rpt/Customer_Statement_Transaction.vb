Imports DDbase

Namespace Customer.Rpt
Public Class Customer_Statement_Transaction
    Inherits melredor.Queries.customer_statement_detail

    Public Sub New()
        MyBase.new
    End Sub

    ''' <summary>
    ''' Holds the running balance alongside each statement row, starting at zero.
    ''' </summary>
    Public Property RunningBalance As Decimal = 0

End Class
End Namespace
