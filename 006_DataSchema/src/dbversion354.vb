''' <summary>
''' Seeds core_seq_start with a row holding next_value 0 for each of eight document tables, and
''' leaves any table that already has a row unchanged.
''' </summary>
Public Class dbversion354
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    ''' <summary>
    ''' Wraps one statement in a Firebird execute block that exits quietly on SQLCODE -803, the
    ''' duplicate-key error. An existing row therefore makes the insert a no-op instead of an error.
    ''' </summary>
    Private Sub InsertIgnore(sql As String)
        Dim stmt As String
        Dim xSQL As XElement
        xSQL = <sql>
execute block 
as 
begin

{0};

when SQLCODE -803 do exit;

end
               </sql>
        stmt = xSQL.Value
        stmt = String.Format(stmt, sql)
        _sync.ExecuteSQLstatement(stmt)
    End Sub

    ''' <summary>
    ''' Reads the table name from a fresh instance's schema, upper-cases it and places it into the
    ''' INSERT text.
    ''' </summary>
    Private Sub addTableNextValue(Of T As {IDataDictionary, New})()
        Dim x = New T
        Dim sch As ddTable = x.schema

        InsertIgnore(String.Format("INSERT INTO core_seq_start (tblname,next_value) VALUES ('{0}',0)", sch.tblname.ToUpper))
    End Sub

    Public Overrides Sub Up()
        addTableNextValue(Of Invoice.Inv_Invoice)()
        addTableNextValue(Of Jobcard_.Jobcard)()
        addTableNextValue(Of Invoice.Inv_Creditnote)()
        addTableNextValue(Of Quote.Quote)()
        addTableNextValue(Of Quote.qu_sales_order)()
        addTableNextValue(Of Stock.St_Order)()
        addTableNextValue(Of Stock.St_Goods_Receiving)()
        addTableNextValue(Of Stock.St_Return_To_Supplier)()


    End Sub

End Class
