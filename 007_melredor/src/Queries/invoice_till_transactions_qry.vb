Namespace Queries

''' <summary>
''' Query over invoice_till_transactions rows, opened in read-only fast mode like the other lookup queries here.
''' </summary>
Public Class invoice_till_transactions_qry
    Inherits MelreDorQuery(Of invoice_till_transactions)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

End Class

End Namespace
