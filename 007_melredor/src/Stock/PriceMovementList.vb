
' A list of price movements keyed by stock number. Lookup scans the list and returns the first
' match, and the get-or-create method appends new entries, so entries made through it stay one per
' stock number.
Namespace Stock
    Public Class PriceMovementList
        Inherits Generic.List(Of PriceMovement)

        Public Function GetPriceMovementEntry(stockno As Integer) As PriceMovement
            For Each pe As PriceMovement In Me
                If pe.stockno = stockno Then Return pe
            Next

            Return Nothing
        End Function

        Public Function GetPriceMovementEntryOrCreate(stockno As Integer) As PriceMovement
            Dim pe = GetPriceMovementEntry(stockno)
            If pe Is Nothing Then
                pe = New PriceMovement()
                pe.stockno = stockno
                Me.Add(pe)
            End If

            Return pe
        End Function
    End Class

End Namespace
