' Adds sales order lines from a mapped CSV or Excel file to a supplied sales order. Only the item
' code and quantity are read. Pre rejects a run without an order, OnRow adds one line per known
' item with a positive quantity, and After saves, recalculates, and saves the lines.
Imports melredor
Imports melredor.Formula.FormulaParser

Public Class SalesOrderExcelCsvImport : Inherits FileImportBase

    Property SalesOrder As Quote.Qu_Sales_Order

    Sub New()
        MyBase.New()

        Dim m As ColumnImportMapping

        m = MyBase.addMap("Item Code", "itemcode")
        m.Required = True
        m = MyBase.addMap("Order Qty", "qty")
        m.Required = True

    End Sub

    Private Sub SalesOrderExcelCsvImport_Pre(ddx As MelreDorContext) Handles MyBase.Pre
        If Me.SalesOrder Is Nothing Then
            Throw New InvalidBizException("Sales Order Required")
        End If
    End Sub

    Private Sub SalesOrderExcelCsvImport_OnRow(ddx As MelreDorContext, row As Dictionary(Of Integer, String)) Handles MyBase.OnRow
        Dim itemcode As String = row(getMap("itemcode").ColumnIndex)
        ' CDec throws on non-numeric text. The base row handler then rolls back that row, adds the
        ' message to Notices, and carries on.
        Dim qty As Decimal = CDec(row(getMap("qty").ColumnIndex))

        ' A zero or negative quantity skips the row without a notice.
        If qty <= 0 Then Exit Sub

        Dim st As Stock.Stmaster = Stock.Stmaster.findByStCode(ddx, itemcode)
        If st Is Nothing Then
            Notices.Add(String.Format("ItemCode:{0} not found in database", itemcode))
        Else
            Dim hd As Quote.Qu_Sales_Order_Detail = Me.SalesOrder.addLine(ddx, st.stockno, Nothing)
            hd.quantity = qty
        End If
    End Sub

    Private Sub SalesOrderExcelCsvImport_After(ddx As MelreDorContext) Handles MyBase.After
        ReportProgress(99, "Saving...")
        ddx.Save(Me.SalesOrder)

        Me.SalesOrder.Calc()
        Me.SalesOrder.Details.Save(ddx)
    End Sub

End Class
