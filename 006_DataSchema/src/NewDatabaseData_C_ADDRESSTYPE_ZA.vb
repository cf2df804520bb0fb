Friend Class NewDatabaseData_C_ADDRESSTYPE_ZA

    Private Class Row
        Property addresstypeno As Integer
        Property description As String
    End Class

    ''' <summary>
    ''' The system address types that melredor's C_Addresstype looks up by name (Billing/BillTo, Delivery).
    ''' </summary>
    Public Shared Sub Import(bdx As ddSync)
        Dim sql As String = "UPDATE OR INSERT INTO C_ADDRESSTYPE ( addresstypeno,description ) VALUES ( @addresstypeno,@description )"
        Dim r = New Row()

        r.addresstypeno = 1
        r.description = "Bill To"
        bdx.RunSQL(sql, r)
        r = New Row()
        r.addresstypeno = 2
        r.description = "Delivery"
        bdx.RunSQL(sql, r)
    End Sub
End Class
