''' <summary>
''' Seeds DBPAYMETHOD with eight payment methods, numbered 1 to 8, from On Account through Direct
''' Bank Payment. One UPDATE OR INSERT statement runs through the ddSync's RunSQL for each Row, and
''' the Row property names mirror the statement's @ parameters. Only entry 1 has a description; the
''' rest send Nothing. The numbers are fixed in code, so when paymethodno is the key, running Import
''' again rewrites the same rows with the same pay_method text instead of appending new ones.
''' </summary>
Friend Class NewDatabaseData_DBPAYMETHOD_ZA

    Private Class Row
        Property paymethodno As Integer
        Property description As String
        Property pay_method As String
    End Class

    Public Shared Sub Import(bdx As ddSync)
        Dim sql As String = "UPDATE OR INSERT INTO DBPAYMETHOD ( paymethodno,description,pay_method ) VALUES ( @paymethodno,@description,@pay_method )"
        Dim r = New Row()

        r.paymethodno = 1
        r.description = "Moenie nommer volg orde verander"
        r.pay_method = "On Account"
        bdx.RunSQL(sql, r)
        r = New Row()
        r.paymethodno = 2
        r.description = Nothing
        r.pay_method = "Cash"
        bdx.RunSQL(sql, r)
        r = New Row()
        r.paymethodno = 3
        r.description = Nothing
        r.pay_method = "Cheque"
        bdx.RunSQL(sql, r)
        r = New Row()
        r.paymethodno = 4
        r.description = Nothing
        r.pay_method = "Credit Card"
        bdx.RunSQL(sql, r)
        r = New Row()
        r.paymethodno = 5
        r.description = Nothing
        r.pay_method = "Debit Card"
        bdx.RunSQL(sql, r)
        r = New Row()
        r.paymethodno = 6
        r.description = Nothing
        r.pay_method = "Voucher"
        bdx.RunSQL(sql, r)
        r = New Row()
        r.paymethodno = 7
        r.description = Nothing
        r.pay_method = "Other"
        bdx.RunSQL(sql, r)
        r = New Row()
        r.paymethodno = 8
        r.description = Nothing
        r.pay_method = "Direct Bank Payment"
        bdx.RunSQL(sql, r)
    End Sub
End Class
