''' <summary>
''' Caches one customer's available credit between calls and subtracts the given on-account amount
''' on each call. A Nothing customer returns due unchanged.
''' </summary>
Public Class InvoiceServicesCachedInfo

    Dim _creditav_cache As Decimal?
    Dim _creditav_cache_custno As Integer = 0
    Public Function CustomerCreditAvailable(Customer As melredor.Customer.Dbmaster, due As Decimal, amount_onaccount As Decimal, salesorderno As Long) As Decimal
        If Customer Is Nothing Then Return due

        ' salesorderno is used only when the value is recomputed. Call ClearCache to refresh it
        ' for the same customer.
        If Not _creditav_cache.HasValue Or (_creditav_cache_custno <> Customer.custno) Then
            _creditav_cache = Customer.CalcCreditAvailable(salesorderno)
            _creditav_cache_custno = Customer.custno
        End If
        Return _creditav_cache - amount_onaccount
    End Function

    Public Sub ClearCache()
        _creditav_cache_custno = 0
        _creditav_cache = Nothing
    End Sub
End Class
