''' <summary>
''' Moves courier charges on goods-receiving rows into st_goods_receiving_cost rows, then sets all
''' goods receiving to currency 1 at rate 1. Each row with a courierno becomes one cost row. The
''' courier is the supplier, the waybill is the reference and the description is "transfer". The
''' exclusive courier amount also serves as the currency amount.
''' </summary>
Public Class dbversion338
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        Dim values As List(Of Dictionary(Of String, Object))
        Dim sql As String
        Dim row As Dictionary(Of String, Object)
        Dim X As XElement

        sql = "select grvno,courier_amount_exc,courier_amount_inc,courier_amount_vat,courier_waybillno,courierno from ST_GOODS_RECEIVING where COURIERNO is not null"

        values = New List(Of Dictionary(Of String, Object))
        values = _sync.getSQLvalues(sql)

        For Each row In values

            X = <sql>
                      INSERT INTO st_goods_receiving_cost 
                        (grvno,supplierno,amount_inc,amount_exc,vatno,vat_amount,reference,description,currencyno,currency_rate_of_exchange,currency_amount_exc) 
                        VALUES (@grvno,@supplierno,@amount_inc,@amount_exc,@vatno,@vat_amount,@reference,@description,@currencyno,@currency_rate_of_exchange,@currency_amount_exc)
                    </sql>
            sql = X.Value

            ' The properties of an anonymous type declared without Key can be changed, which lets
            ' vatno be set below. CDec makes vat_amount a Decimal so it can be compared with zero.
            Dim where = New With {.supplierno = row("courierno"), .amount_inc = row("courier_amount_inc"), .amount_exc = row("courier_amount_exc"), .vatno = Nothing, .vat_amount = CDec(row("courier_amount_vat")), .reference = row("courier_waybillno"), .description = "transfer", .currencyno = 1, .currency_rate_of_exchange = 1, .currency_amount_exc = row("courier_amount_exc"), .grvno = row("grvno")}

            ' VAT above zero picks vatno 15, and zero or less picks 28. Example: a courier VAT of
            ' 14.00 gives 15, and 0.00 gives 28.
            If where.vat_amount > 0 Then
                where.vatno = 15
            Else
                where.vatno = 28
            End If

            _sync.RunSQL(sql, where)

        Next

        ' These updates cover every row, not only rows with a courier. Detail currency amounts
        ' copy unit_price_exc, which matches the rate of 1 set above.
        _sync.ExecuteSQL("UPDATE ST_GOODS_RECEIVING SET SUPPLIER_INVOICE_CURRENCYNO = 1,SUPPLIER_INVOICE_CURRENCY_ROE=1")
        _sync.ExecuteSQL("UPDATE ST_GOODS_RECEIVING_DETAIL SET CURRENCY_AMOUNT_EXC = UNIT_PRICE_EXC")

    End Sub

End Class
