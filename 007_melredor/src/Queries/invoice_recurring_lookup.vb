' Adds two commission percentages, based on the excluding and including totals, derived from
' commission_amount and writing it back when set.
Imports melredor.Components
Imports ServiceStack

Namespace Queries
Partial Public Class invoice_recurring_lookup
	Inherits DDBaseGeneric(Of invoice_recurring_lookup)

    Public Property CommisionPercentageOfTotalExcl As Decimal
        Get
            ' Example: commission 25 on a total of 200 reads 12.5, and setting 12.5 writes 25. A
            ' zero total reads 0.
            If totalex = 0D Then Return 0D
            Return CDec(Math.Round(CDbl(commission_amount / totalex) * 100, 2))
        End Get
        Set(value As Decimal)
            commission_amount = CDec(Math.Round(CDbl(totalex * value) / 100, 2))
        End Set
    End Property

    Public Property CommisionPercentageOfTotalIncl As Decimal
        Get
            If totalinc = 0D Then Return 0D
            Return CDec(Math.Round(CDbl(commission_amount / totalinc) * 100, 2))
        End Get
        Set(value As Decimal)
            commission_amount = CDec(Math.Round(CDbl(totalinc * value) / 100, 2))
        End Set
    End Property

End Class
End Namespace
