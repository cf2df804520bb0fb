' Extends the stored third-party finance record with required-field validation and with deposit
' and fee amounts worked out from its percentages. When the fee account is chosen, it also fills
' in a default tax from that account.
Namespace Invoice
Public Class Inv_3Rdparty_Finance
    Inherits melredor.DD.Invoice.Inv_3Rdparty_Finance

    Public Function IsValid() As Boolean
        ' Stops at the first missing field, so at most one column error is set per call.
        ClearErrors()
        If Not finance_customerno.HasValue Then
            SetColumnError("finance_customerno", "Financier Account Required")
            Return False
        End If
        If Not fee_glaccno.HasValue Then
            SetColumnError("fee_glaccno", "Fee Account Required")
            Return False
        End If
        If Not fee_taxno.HasValue Then
            SetColumnError("fee_taxno", "Fee Tax Required")
            Return False
        End If
        Return True
    End Function

    Public Function DepositRequired(invtotal As Decimal) As Decimal
        ' Percentages are whole numbers. For example, a 1,000 total with deposit_perc 10 gives
        ' 100.
        Return invtotal * deposit_perc / 100
    End Function

    Public Function FeeAmount(amt As Decimal) As Decimal
        Return amt * fee_perc / 100
    End Function

    Private Sub Inv_3Rdparty_Finance_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Setting a fee account reloads it and replaces fee_taxno with the account's default VAT.
        ' Clearing the account leaves the tax unchanged.
        If e.PropertyName = "fee_glaccno" Then
            If fee_glaccno.HasValue Then
                loadFee_Glacc(False, False)
                fee_taxno = Fee_Glacc.vatdefaultno
            End If
        End If
    End Sub
End Class
End Namespace
