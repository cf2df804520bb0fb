Option Strict On
Namespace Queries
''' <summary>
''' Summary of till transactions 
''' </summary>
Partial Public Class cashup_till_summary
    Inherits DDBaseGeneric(Of cashup_till_summary)

    ''' <summary>
    ''' Amount that should be in the till for this cashup number
    ''' </summary>
    ReadOnly Property CashAtTill As Decimal
        Get
            ' Adds the two stored sums as they are, so cash 250.00 and payout -40.00 give 210.00.
            Return cash + payout
        End Get
    End Property

End Class
End Namespace
