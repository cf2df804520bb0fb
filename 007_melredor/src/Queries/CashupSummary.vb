' Extends a till cashup summary with its payout transactions, plus a query that builds summaries
' in read-only fast mode with one as-of parameter. LoadPayOuts filters till transactions by this
' summary's cashup, and by till and branch when set, keeping only nonzero payouts.
Namespace Queries
Public Class CashupSummary : Inherits cashup_till_summary
#Region "Payout"

    Public Property PayOuts As New MelreDorBindingList(Of invoice_till_transactions)
    Public Sub LoadPayOuts(ByVal ddx As MelreDorContext)

        Dim sqlPayouts = New invoice_till_transactions_qry(ddx)
        ' A zero cashupno is passed to the filter as Nothing rather than 0.
        If Me.cashupno = 0 Then
            sqlPayouts.AddWhere("cashupno", Nothing)
        Else
            sqlPayouts.AddWhere("cashupno", Me.cashupno)
        End If

        If Me.tillno.HasValue Then
            sqlPayouts.AddWhere("tillno", Me.tillno)
        End If

        If Me.branchno.HasValue Then
            sqlPayouts.AddWhere("branchno", Me.branchno)
        End If

        sqlPayouts.AddWhere("amount_payout", "<>", 0)
        sqlPayouts.Run()

        ' This replaces the list object, so code holding the previous PayOuts list will not see
        ' the new rows.
        PayOuts = sqlPayouts.List

    End Sub

#End Region

End Class
Public Class CashupSummary_qry : Inherits MelreDorQuery(Of CashupSummary)
    Public Sub New(ByVal ddx As MelreDorContext, asofp As DateTime?)
        MyBase.New(ddx)
        _readonly_fast_mode = True
        ' Clearing first makes ASOFP the only query parameter.
        _query_parameters.Clear()
        _query_parameters.Add("ASOFP", asofp)
    End Sub
End Class
End Namespace
