' Adds quote lines from a mapped CSV or Excel file to a supplied quote through the base class's
' row events. Pre rejects a run without a quote. OnRow adds a line for each known item with a
' positive quantity, and After saves the quote, recalculates it, and saves its lines.
Imports melredor
Imports melredor.Formula.FormulaParser

Public Class QuoteCSVExcelFileImport : Inherits FileImportBase

    Property Quote As Quote.Quote

    Public Sub New()
        MyBase.New()

        Dim m As ColumnImportMapping

        m = MyBase.addMap("Item Code", "itemcode")
        m.Required = True
        m = MyBase.addMap("Order Qty", "qty")
        m.Required = True
        ' Price and description are optional, so a file without them still passes the required
        ' check.
        m = MyBase.addMap("Unit Price Incl", "unitprice.incl")
        m = MyBase.addMap("Description", "description")

    End Sub
    Private Sub QuoteCSVExcelFileImport_After(ddx As MelreDorContext) Handles MyBase.After
        ReportProgress(99, "Saving...")
        ddx.Save(Quote)

        Quote.Calc()
        Quote.Details.Save(ddx)
    End Sub

    Private Sub QuoteCSVExcelFileImport_OnRow(ddx As MelreDorContext, row As Dictionary(Of Integer, String)) Handles MyBase.OnRow
        Dim code As String = Me.getValue("itemcode", row)
        ' getValueDecimal returns zero for unmapped, missing or unparsable cells, so a non-numeric
        ' qty is silently skipped by the quantity check.
        Dim qty As Decimal = Me.getValueDecimal("qty", row)
        Dim price As Decimal = Me.getValueDecimal("unitprice.incl", row)
        Dim descr As String = Me.getValue("description", row)

        If qty <= 0 Then Exit Sub

        Dim st As Stock.Stmaster = Stock.Stmaster.findByStCode(ddx, code)
        If st Is Nothing Then
            Notices.Add(String.Format("ItemCode:{0} not found in database", code))
        Else

            Dim qline As Quote.Quotedetail = Me.Quote.addLine(ddx, st.stockno, Nothing)
            qline.quantity = qty
            ' Any nonzero price from the file, including a negative one, replaces the price set by
            ' addLine.
            If price <> 0 Then
                qline.unitprice_inc = price
            End If
            If Not String.IsNullOrWhiteSpace(descr) Then
                qline.description = descr
            End If
        End If
    End Sub

    Private Sub QuoteCSVExcelFileImport_Pre(ddx As MelreDorContext) Handles MyBase.Pre
        If Me.Quote Is Nothing Then
            Throw New InvalidBizException("Quote Required")
        End If
    End Sub


End Class
