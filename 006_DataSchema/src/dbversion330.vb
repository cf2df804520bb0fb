''' <summary>
''' After sync, fills a missing supplier_invoice_date on goods-receiving rows with arrived_date;
''' rows where both dates are null are left unchanged.
''' </summary>
Public Class dbversion330
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        Dim SQL As String
        Dim X As XElement
        X = <sql>UPDATE st_goods_receiving SET supplier_invoice_date = arrived_date WHERE supplier_invoice_date is null AND arrived_date is not null</sql>
        SQL = X.Value
        _sync.ExecuteSQL(SQL)
    End Sub

End Class
