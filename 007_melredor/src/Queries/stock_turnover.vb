' Adds read-only figures computed on each read from the loaded fields: differences against pr10, a
' per-rep split of the discounted line total, and markup over last purchase cost.
Imports melredor.AppCore


Namespace Queries
''' <summary>
''' Summary of stock_turnover
''' </summary>
Partial Public Class stock_turnover
  Inherits DDBaseGeneric(Of stock_turnover)

  ReadOnly Property Pr10DiffPerc() As Decimal
    Get
      Dim _result As Decimal = 0
      Try
        ' Example: linetotal_exc −110 and pr10 100 give (1.1 − 1) × 100 × −1 = −10.00. A pr10 of 0
        ' divides by 1, and any failure returns 0.
        _result = Math.Round(((Math.Abs(linetotal_exc) / IIf(pr10 = 0, 1, pr10)) - 1) * 100 * IIf(linetotal_exc >= 0, 1, -1), 2)
        Return _result
      Catch ex As Exception
        Return 0
      End Try
    End Get
  End Property

  ReadOnly Property Pr10DiffAmt() As Decimal
    Get
      Dim _result As Decimal = 0
      Try
        _result = Math.Round(Math.Abs(linetotal_exc) - pr10, 2)
        Return _result
      Catch ex As Exception
        Return 0
      End Try
    End Get
  End Property

  ReadOnly Property Rep1Total As Decimal
    Get
      If rep2no.HasValue = True Then 'Only divided by 2 if the second rep is set
        Return linetotal_exc_min_totaldisc / 2
      Else
        Return linetotal_exc_min_totaldisc
      End If
    End Get
  End Property

  ReadOnly Property Rep2Total As Decimal
    Get
      If rep2no.HasValue = True Then
        Return linetotal_exc_min_totaldisc / 2
      End If
      Return 0
    End Get
  End Property

  ReadOnly Property MarkupLastPurchaseCost As Decimal
    Get
      Dim _lpcost As Decimal = AppCore.Utils.SmartRound(last_purchase_cost * quantity, 2)
      Dim _resultdiff As Decimal
      Dim result As Decimal
      _resultdiff = linetotal_exc - _lpcost

      ' With the rounded cost product at 20 and linetotal_exc 25, the result is (25 − 20) / 20 ×
      ' 100 = 25. A zero product returns 100 before any division.
      If _lpcost = 0 Then
        Return 100
      End If
      result = AppCore.Utils.SmartRound((_resultdiff / _lpcost) * 100, 2)
      Return result
    End Get
  End Property


End Class
End Namespace
