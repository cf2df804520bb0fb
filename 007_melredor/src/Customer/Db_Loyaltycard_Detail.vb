' Computes points for an invoice as invoice_amount × the card type's earn_percentage / 100, so 200
' at 5% gives 10. It then records a note with the points, user, time and card name.
Namespace Customer
Public Class Db_Loyaltycard_Detail : Inherits DD.Customer.Db_Loyaltycard_Detail
    Public Sub CalcPoints()
        Me.loadCustomer(False, False)
        Me.Customer.loadLoyaltycard_Type(False, False)

        points = invoice_amount * Customer.Loyaltycard_Type.earn_percentage / 100
        nota = String.Format("{0} points earned on {3} at {4}% Emp: {1} on {2} - {5} card", points, _ddx.ActiveUser.empcode, DateTime.Now, invoice_amount, Customer.Loyaltycard_Type.earn_percentage, Customer.Loyaltycard_Type.cardname)
    End Sub


End Class
End Namespace
