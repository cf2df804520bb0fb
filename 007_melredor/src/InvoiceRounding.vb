''' <summary>
''' Cash rounding of amounts due, to the multiple of cents set in invoice.rounding.cents (0 turns it off).
''' </summary>
Public Module InvoiceRounding

    ''' <summary>Rounds down to the configured cents: with 10 cents, 207.37 becomes 207.30.</summary>
    Public Function RoundDownToSetting(ddx As MelreDorContext, amount As Decimal) As Decimal
        Dim stp = RoundingStep(ddx)
        If stp <= 0 Then Return amount
        Return Math.Floor(amount / stp) * stp
    End Function

    ''' <summary>Rounds up to the configured cents: with 10 cents, 207.31 becomes 207.40.</summary>
    Public Function RoundUpToSetting(ddx As MelreDorContext, amount As Decimal) As Decimal
        Dim stp = RoundingStep(ddx)
        If stp <= 0 Then Return amount
        Return Math.Ceiling(amount / stp) * stp
    End Function

    Private Function RoundingStep(ddx As MelreDorContext) As Decimal
        Return CDec(ddx.Config.getConfigInt("invoice.rounding.cents")) / 100D
    End Function

End Module
