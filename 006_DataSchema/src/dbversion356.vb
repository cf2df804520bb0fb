''' <summary>
''' Gives each of the eight core_seq_start rows a readable description. Rows are matched by the
''' upper-cased table name taken from each type's schema.
''' </summary>
Public Class dbversion356
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    ''' <summary>
    ''' Only changes rows already present; if the table has no core_seq_start row, the UPDATE
    ''' affects nothing and raises no error of its own.
    ''' </summary>
    Private Sub UpdateAddDescription(Of t As {IDataDictionary, New})(ByVal descr As String)
        Dim x = New t
        Dim sch As ddTable = x.schema

        ' Argument {0} is the table name and {1} is the description, both placed into the SQL
        ' text.
        _sync.ExecuteSQL(String.Format("UPDATE core_seq_start SET description='{1}' WHERE tblname='{0}'", sch.tblname.ToUpper, descr))
    End Sub

    Public Overrides Sub Up()
        UpdateAddDescription(Of Invoice.Inv_Invoice)("Invoice")
        UpdateAddDescription(Of Jobcard_.Jobcard)("Jobcard")
        UpdateAddDescription(Of Invoice.Inv_Creditnote)("Credit Note")
        UpdateAddDescription(Of Quote.Quote)("Quote")
        UpdateAddDescription(Of Quote.qu_sales_order)("Sales Order")
        UpdateAddDescription(Of Stock.St_Order)("Purchase Order")
        UpdateAddDescription(Of Stock.St_Goods_Receiving)("Goods Receiving/GRV")
        UpdateAddDescription(Of Stock.St_Return_To_Supplier)("Return to Sender/RTS")
    End Sub

End Class
