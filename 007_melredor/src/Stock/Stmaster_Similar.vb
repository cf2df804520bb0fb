' Static helpers on the similar-items table. SimilarTo hands the stock number to a query and
' returns its list.
Namespace Stock
Public Class Stmaster_Similar
    Inherits DD.Stock.Stmaster_Similar

    Public Shared Function SimilarTo(ddx As MelreDorContext, stockno As Integer) As MelreDorBindingList(Of Queries.stock_similar)
        Dim q As New Queries.stock_similar_qry(ddx, stockno)
        q.Run()
        Return q.List
    End Function

    ''' <summary>
    ''' A row matches when each of its two columns equals either number, so for items 7 and 9 the
    ''' rows (7,9) and (9,7) both count, as do (7,7) and (9,9). RemoveSimilarity deletes the same
    ''' set.
    ''' </summary>
    Public Shared Function SimilarityExists(ddx As MelreDorContext, stocknoA As Integer, stocknoB As Integer) As Boolean
        Dim l = ddx.getSQLScalarValuesInteger("SELECT stmaster_similar_no FROM Stmaster_Similar WHERE (main_stockno = @stocknoA OR main_stockno = @stocknoB) AND (similar_stockno = @stocknoA OR similar_stockno = @stocknoB)", New With {.stocknoA = stocknoA, .stocknoB = stocknoB})
        Return l.Count > 0
    End Function

    Public Shared Sub RemoveSimilarity(ddx As MelreDorContext, stocknoA As Integer, stocknoB As Integer)
        ddx.runSQL("DELETE FROM Stmaster_Similar WHERE (main_stockno = @stocknoA OR main_stockno = @stocknoB) AND (similar_stockno = @stocknoA OR similar_stockno = @stocknoB)", New With {.stocknoA = stocknoA, .stocknoB = stocknoB})
    End Sub
End Class
End Namespace
