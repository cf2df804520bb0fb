' Moves one tax system from VAT rate RateFrom to RateTo, then recalculates open documents and
' stock prices under the new rate. Run checks its inputs, rewrites the tax system's text and its
' matching rate rows inside one BeginSave/EndSave pair, then calls doQuote, doSalesOrder,
' doJobcard, doRecurringInvoice and updatePrices in that order. Each of those first collects
' primary keys through a subselect, then loads, recalculates and saves one record at a time in its
' own BeginSave/EndSave pair. All of them read the shared TaxSystemNo, KeepTotals and
' AdjustFixedPrices settings, so set these before calling Run.
Namespace GL
Public Class VatChanger
    Inherits MaintenanceBase

    Public Property TaxSystemNo As Integer?
    Public Property RateFrom As Decimal
    Public Property RateTo As Decimal
    Public Property KeepTotals As Boolean = True
    Public Property AdjustFixedPrices As Boolean = True

    Public Overrides Sub Run(ddx As MelreDorContext)

        ' Both checks run before any save: a missing tax system or an unchanged rate stops the run
        ' with nothing written.
        If TaxSystemNo Is Nothing Then Throw New InvalidBizException("Tax System Required")
        If RateFrom = RateTo Then Throw New InvalidBizException("VAT rates are the same")

        Try
            ddx.__FireEvents = False ' do not fire events - this will contain many legacy code and event may be going to fail.
            ' Opens the save block for the tax system and its rate rows, which EndSave below
            ' closes before any document is touched.
            ddx.BeginSave()

            Dim vtOld As melredor.Common.C_Vattable
            Dim vtNew As melredor.Common.C_Vattable

            Dim ts = ddx.Load(Of melredor.Common.C_Tax_System)(TaxSystemNo)
            ' Replace takes the decimals as text, so with RateFrom 15 and RateTo 16 the
            ' description "VAT 15%" becomes "VAT 16%".
            ts.description = ts.description.Replace(RateFrom, RateTo)
            If ts.name_long IsNot Nothing Then ts.name_long = ts.name_long.Replace(RateFrom, RateTo)
            If ts.name_short IsNot Nothing Then ts.name_short = ts.name_short.Replace(RateFrom, RateTo)
            ddx.Save(ts)

            ReportProgress(1, "Updating tax tables")

            ts.Taxes.Load()
            ' Gets the "Input" and "Output" rows at the old rate, which the loop below leaves at
            ' RateFrom.
            vtOld = ts.FindOrCreate(ddx, $"Input {RateFrom}%", "I", RateFrom)
            vtNew = ts.FindOrCreate(ddx, $"Output {RateFrom}%", "O", RateFrom)

            For Each vt In ts.Taxes
                ' Only rows at exactly RateFrom move, and the two rows found above are skipped by
                ' their vatno.
                If vt.rate_per = RateFrom And vt.vatno <> vtOld.vatno And vt.vatno <> vtNew.vatno Then
                    vt.rate_per = RateTo
                    vt.description = vt.description.Replace(RateFrom, RateTo)
                End If
            Next

            ts.Taxes.Save(ddx)

            ddx.EndSave()

            ' Do everything else

            doQuote(ddx)

            doSalesOrder(ddx)

            doJobcard(ddx)

            doRecurringInvoice(ddx)

            ' Prices are updated last, after every open quote, order, jobcard and recurring
            ' invoice has been recalculated.
            updatePrices(ddx)


        Catch ex As Exception
            ' Rolls back and rethrows the same exception, so a caller sees the failure from
            ' whichever step raised it.
            ddx.RollbackTransaction()
            AppCore.Utils.PreserveStackTrace(ex)
            Throw
        End Try

    End Sub

    Private Sub updatePrices(ddx As MelreDorContext)
        ' Do pricing
        Dim qBestPrices As MelreDorQuery(Of melredor.Stock.Stmaster) = New MelreDorQuery(Of melredor.Stock.Stmaster)(ddx)

        ' The query has no filter, so every stock item is visited, whatever tax system it uses.
        Dim stIDs = ddx.getSQLScalarValuesInteger(qBestPrices.asPKSubSelect, Nothing)
        Dim i As Integer = 0

        For Each stno In stIDs
            ddx.BeginSave()
            i += 1
            ReportProgress(2, $"Price Update {i} of {stIDs.Count}")
            Dim st = ddx.Load(Of Stock.Stmaster)(stno)
            st.Units.Load(ddx)
            For Each un In st.Units
                ' With AdjustFixedPrices off, fixed ("F") units keep their prices untouched.
                If (AdjustFixedPrices = False) And un.pricetype = "F" Then Continue For 'skip
                ' Only fixed units stored as VAT-inclusive ("I") get the temporary switch below;
                ' others go straight to UpdatePrices.
                Dim bOrig As Boolean = (un.pricetype = "F" And un.inc_or_exc = "I")
                If AdjustFixedPrices And bOrig Then
                    ' force FIXED prices to exc vat temporarily
                    un.inc_or_exc = "E"
                End If

                un.UpdatePrices()

                If AdjustFixedPrices And bOrig Then
                    ' Restores the inclusive flag, so the unit is saved with its original "I"
                    ' setting once UpdatePrices has run on it as exclusive.
                    un.inc_or_exc = "I" ' back to incl vat
                End If
                ddx.Save(un)
            Next
            ddx.EndSave()
        Next

    End Sub

    ''' <summary>
    ''' Recalculates quotes that are not completed and use this tax system.
    ''' </summary>
    Private Sub doQuote(ddx As MelreDorContext)
        ' Do quotes
        Dim qQuote As MelreDorQuery(Of Quote.Quote) = New MelreDorQuery(Of Quote.Quote)(ddx)
        qQuote.AddWhere("completed", False)
        qQuote.AddWhere("taxsystemno", TaxSystemNo)

        Dim qtIDs = ddx.getSQLScalarValuesInteger(qQuote.asPKSubSelect, Nothing)
        Dim i As Integer = 0

        For Each qtno In qtIDs
            ' Each record gets its own save block, so the work is committed one record at a time.
            ddx.BeginSave()
            i += 1
            ReportProgress(2, $"Quote {i} of {qtIDs.Count}")
            Dim qt = ddx.Load(Of Quote.Quote)(qtno)
            qt.Details.Load()
            For Each qd In qt.Details
                ' KeepTotals marks the inclusive unit price as the changed field, otherwise the
                ' exclusive one, before Calc runs on the header.
                If KeepTotals Then
                    qd.PropertyHasChanged("unitprice_inc")
                Else
                    qd.PropertyHasChanged("unitprice_exc")
                End If
            Next
            qt.Calc()
            ' The header is saved before its detail lines.
            ddx.Save(qt)
            qt.Details.Save(ddx)
            ddx.EndSave()
        Next
    End Sub

    ''' <summary>
    ''' Same steps as doQuote, for sales orders that are neither complete nor cancelled.
    ''' </summary>
    Private Sub doSalesOrder(ddx As MelreDorContext)
        ' Do sales orders
        Dim qSO As MelreDorQuery(Of Quote.Qu_Sales_Order) = New MelreDorQuery(Of Quote.Qu_Sales_Order)(ddx)
        qSO.AddWhere("is_complete", False)
        qSO.AddWhere("is_cancelled", False)
        qSO.AddWhere("taxsystemno", TaxSystemNo)

        Dim sOIDs = ddx.getSQLScalarValuesInteger(qSO.asPKSubSelect, Nothing)
        Dim i As Integer = 0

        For Each soid In sOIDs
            ddx.BeginSave()
            i += 1
            ReportProgress(2, $"Sales Order {i} of {sOIDs.Count}")
            Dim so = ddx.Load(Of Quote.Qu_Sales_Order)(soid)
            so.Details.Load()
            For Each sod In so.Details
                If KeepTotals Then
                    sod.PropertyHasChanged("unitprice_inc")
                Else
                    sod.PropertyHasChanged("unitprice_exc")
                End If
            Next
            so.Calc()
            ddx.Save(so)
            so.Details.Save(ddx)
            ddx.EndSave()
        Next
    End Sub

    ''' <summary>
    ''' Same steps as doQuote, for jobcards that are neither completed nor cancelled.
    ''' </summary>
    Private Sub doJobcard(ddx As MelreDorContext)
        ' Do jobcards
        Dim qJob As MelreDorQuery(Of melredor.Jobcard_.Jobcard) = New MelreDorQuery(Of melredor.Jobcard_.Jobcard)(ddx)
        qJob.AddWhere("completed", False)
        qJob.AddWhere("cancelled", False)
        qJob.AddWhere("taxsystemno", TaxSystemNo)

        Dim jIDs = ddx.getSQLScalarValuesInteger(qJob.asPKSubSelect, Nothing)
        Dim i As Integer = 0

        For Each jId In jIDs
            ddx.BeginSave()
            i += 1
            ReportProgress(2, $"Job {i} of {jIDs.Count}")
            Dim j = ddx.Load(Of Jobcard_.Jobcard)(jId)
            j.Details.Load()
            For Each jd In j.Details
                If KeepTotals Then
                    jd.PropertyHasChanged("unitprice_inc")
                Else
                    jd.PropertyHasChanged("unitprice_exc")
                End If
            Next
            j.Calc()
            ddx.Save(j)
            j.Details.Save(ddx)
            ddx.EndSave()
        Next
    End Sub

    ''' <summary>
    ''' Same steps as doQuote, for every recurring invoice on this tax system, whatever its status.
    ''' </summary>
    Private Sub doRecurringInvoice(ddx As MelreDorContext)

        ' Do recurring invoices
        Dim qRI As MelreDorQuery(Of Invoice.Inv_Recur_Invoice) = New MelreDorQuery(Of Invoice.Inv_Recur_Invoice)(ddx)
        qRI.AddWhere("taxsystemno", TaxSystemNo)

        Dim riIDs = ddx.getSQLScalarValuesInteger(qRI.asPKSubSelect, Nothing)
        Dim i As Integer = 0

        For Each riId In riIDs
            ddx.BeginSave()
            i += 1
            ReportProgress(2, $"Recurring Invoice {i} of {riIDs.Count}")
            Dim ri = ddx.Load(Of Invoice.Inv_Recur_Invoice)(riId)
            ri.Details.Load()
            For Each rid In ri.Details
                If KeepTotals Then
                    rid.PropertyHasChanged("unitprice_inc")
                Else
                    rid.PropertyHasChanged("unitprice_exc")
                End If
            Next
            ri.Calc()
            ddx.Save(ri)
            ri.Details.Save(ddx)
            ddx.EndSave()
        Next


    End Sub

End Class
End Namespace
