' Runs the stock_markup_compare query with read-only fast mode set in the constructor; All builds,
' runs and returns the resulting list in one call.
Namespace Queries
Public Class stock_markup_compare_qry
    Inherits MelreDorQuery(Of stock_markup_compare)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_markup_compare)
        Dim QRY = New stock_markup_compare_qry(ddx)
        QRY.Run()
        Return QRY.List
    End Function

End Class
End Namespace
