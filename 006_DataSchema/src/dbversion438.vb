''' <summary>
''' Links invoice detail lines to the sales order lines they came from, then recalculates the
''' quantity invoiced on each sales order line. Does nothing when QU_SALES_ORDER_DETAIL has no
''' invoiceno column.
''' </summary>
Public Class dbversion438
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()

        Dim SQL As XElement

        If Not _sync.ColumnExists("QU_SALES_ORDER_DETAIL", "invoiceno") Then
            'This must be a fresh database and nothing to convert
            Exit Sub
        End If

        With _sync

            ' For each sales order line with an invoiceno, sets SALESORDERDETAILNO on the first
            ' unlinked invoice line with the same stock, quantity, invoice and exclusive line
            ' total. "rows 1" lets one order line claim only one invoice line, and "is null" stops
            ' two order lines claiming the same one.
            SQL = <sql>EXECUTE BLOCK
AS
DECLARE VARIABLE soid integer;
DECLARE VARIABLE stockno integer;
DECLARE VARIABLE qty integer;
DECLARE VARIABLE linetotalexc NUMERIC(15,6);
DECLARE VARIABLE invno integer;
BEGIN
for select SALESORDERDETAILNO,STOCKNO, QUANTITY, invoiceno,LINETOTAL_EXC  from QU_SALES_ORDER_DETAIL where invoiceno is not null
into :soid, :stockno, :qty, :invno, linetotalexc 
do update INV_INVOICE_DETAIL set SALESORDERDETAILNO = :soid
where stockno = :stockno AND QUANTITY = :qty and INVOICENO = :invno AND LINETOTAL_EXC = :linetotalexc AND SALESORDERDETAILNO is null rows 1;
END</sql>
            .ExecuteSQLstatement(SQL.Value)
            ' Commits the links before the totals below are built from them.
            .CommitTransaction()
            .BeginTransaction()

            ' Resets the allocation and invoice-now fields, and sets QUANTITY_INVOICED to the sum
            ' of linked invoice quantities, or 0 when none are linked.
            .ExecuteSQLstatement("update QU_SALES_ORDER_DETAIL set QUANTITY_ALLOCATED = 0,IS_INVOICE_NOW=0,QUANTITY_INVOICED=(select coalesce(sum(quantity),0) from INV_INVOICE_DETAIL WHERE INV_INVOICE_DETAIL.SALESORDERDETAILNO=QU_SALES_ORDER_DETAIL.SALESORDERDETAILNO)")

        End With


    End Sub

End Class
