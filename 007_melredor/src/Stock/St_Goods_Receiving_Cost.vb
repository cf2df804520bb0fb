' Models one cost line on a goods receiving and keeps its currency amount, local exclusive amount,
' VAT and inclusive amount in step with each other. Init sets the defaults, and PropertyModify
' rounds or clamps values as they are set. The PropertyChanged handler recalculates the dependent
' amounts with change events suspended, so its own writes do not re-enter it, and then tells the
' parent receiving that its costs changed. isValid stops at the first failed check and records the
' error.
Imports ServiceStack.Text

Imports AppCore
Imports melredor.Common
Imports melredor.DD.Stock

Namespace Stock

  Public Class St_Goods_Receiving_Cost
    Inherits DD.Stock.St_Goods_Receiving_Cost
    Implements IDetailObject(Of St_Goods_Receiving)

    Public Sub setParent(ob As St_Goods_Receiving) Implements IDetailObject(Of St_Goods_Receiving).setParent
      setGrv(ob)
    End Sub

    Public Overloads Sub Init(ddx As MelreDorContext)
      _ddx = ddx

      ' If the non-applicable VAT lookup throws, vatno stays unset, and the VAT recalculations
      ' below are skipped until one is assigned.
      currencyno = _ddx.Config.getConfigInt("app.currency.default")

      Try
        vatno = C_Vattable.NotApplicable(ddx).vatno ' Default to Non Vat
      Catch ex As Exception
      End Try

      ' A rate of 1 makes the local and currency amounts start out equal.
      currency_rate_of_exchange = 1
    End Sub

    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
      If propName = "currency_amount_exc" Then value = SmartRound(value, 2)

      ' Rates of zero or below are stored as 1, so the divisions by the rate further down never
      ' divide by zero.
      If propName = "currency_rate_of_exchange" AndAlso value <= 0 Then value = 1
      Return MyBase.PropertyModify(propName, value)
    End Function

    Private Sub St_Goods_Receiving_Cost_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
      ' A new supplier sets the VAT code from its VAT registration and takes the supplier's
      ' currency when it has one.
      If e.PropertyName = "supplierno" Then
        If supplierno IsNot Nothing Then
          loadSupplier(False, False)
          If Supplier.is_vat_registered Then
            vatno = C_Vattable.NormalInput(_ddx).vatno
          Else
            vatno = C_Vattable.NotApplicable(_ddx).vatno
          End If
          If Supplier.currencyno IsNot Nothing Then currencyno = Supplier.currencyno
        End If
      End If


      If e.PropertyName = "amount_exc" Then
        ' On a levy VAT code the exclusive amount must stay zero, so a nonzero entry is reset, and
        ' that reset runs this handler again with zero.
        If isloadedVat() AndAlso Vat.is_levy Then
          If amount_exc <> 0 Then
            amount_exc = 0
            Return
          End If
        End If

        SuspendPropertyChangeEvent()
        ' Local is converted to currency by dividing by the rate, e.g. 150 / 1.5 gives 100.00.
        currency_amount_exc = Math.Round(amount_exc / currency_rate_of_exchange, 2)
        ResumePropertyChangeEvent()
      End If

      If e.PropertyName = "amount_exc" Or e.PropertyName = "currency_amount_exc" Or e.PropertyName = "currency_rate_of_exchange" Or e.PropertyName = "vatno" Then
        SuspendPropertyChangeEvent()
        ' Other triggers go the opposite way, so currency 100 at rate 1.5 gives a local amount of
        ' 150.00.
        If e.PropertyName <> "amount_exc" Then amount_exc = Math.Round(currency_amount_exc * currency_rate_of_exchange, 2)

        If vatno IsNot Nothing Then
          loadVat(False, False)

          ' For a levy, the whole inclusive amount is VAT and both exclusive amounts are zero.
          If Vat.is_levy Then
            vat_amount = amount_inc
            amount_exc = 0
            currency_amount_exc = 0
          Else
            ' Intermediate results are kept to 3 decimals and then rounded to 2.
            amount_inc = SmartRound(Vat.InclusiveFromExclusive(amount_exc, False, 3), 2)
            vat_amount = SmartRound(Vat.amountFromExclusive(amount_exc, False), 2)
          End If
        End If
        ResumePropertyChangeEvent()
      End If

      If e.PropertyName = "vat_amount" Then
        SuspendPropertyChangeEvent()
        ' Editing VAT directly changes only the inclusive total, and the exclusive amount is left
        ' as it is.
        amount_inc = amount_exc + vat_amount
        ResumePropertyChangeEvent()
      End If

      If e.PropertyName = "amount_inc" Then
        SuspendPropertyChangeEvent()

        If vatno IsNot Nothing Then
          loadVat(False, False)

          If Vat.is_levy Then
            amount_exc = 0
            vat_amount = amount_inc
            currency_amount_exc = 0
          Else
            ' This inverts the exclusive-side calculation: exclusive comes from inclusive, VAT is
            ' the remainder, and currency follows the rate.
            amount_exc = SmartRound(Vat.ExclusiveFromInclusive(amount_inc, False, 3), 2)
            vat_amount = SmartRound(amount_inc - Vat.ExclusiveFromInclusive(amount_inc, False, 3), 2)
            currency_amount_exc = Math.Round(amount_exc / currency_rate_of_exchange, 2)
          End If
        End If
        ResumePropertyChangeEvent()
      End If

      ' The parent is notified after every property change, including ones that recalculated
      ' nothing.
      If grvno IsNot Nothing Then Grv.DetailChanged("costs")
    End Sub

    ' Validation
    Public Function isValid() As Boolean
      ClearErrors()

      If supplierno Is Nothing Then
        _error = "Supplier Required"

        Return False
      End If

      If currency_rate_of_exchange <= 0 Then
        _error = "RoE can't be Zero(0) or below"

        Return False
      End If

      ' Inclusive and VAT must share the exclusive amount's sign, and zero is treated as positive.
      If amount_exc >= 0 Then
        If amount_inc < 0 Then
          SetColumnError("amount_inc", "Incl can't be negative if Excl is positive")
          Return False
        End If

        If vat_amount < 0 Then
          SetColumnError("vat_amount", "VAT can't be negative if Excl is positive")
          Return False
        End If
      Else
        If amount_inc > 0 Then
          SetColumnError("amount_inc", "Incl can't be negative if Excl is negative")
          Return False
        End If

        If vat_amount > 0 Then
          SetColumnError("vat_amount", "VAT can't be negative if Excl is negative")
          Return False
        End If
      End If

      ' The check compares at 2 decimals, so 100.00 plus 15.00 must equal 115.00.
      If SmartRound(amount_exc + vat_amount, 2) <> SmartRound(amount_inc, 2) Then
        SetColumnError("", "Excl + Tax does not equal Incl")
        Return False
      End If

      Return True
    End Function

    Public Function _Serializable() As Dictionary(Of String, Object)
      Return _ToDictionary
    End Function
  End Class

End Namespace
