''' <summary>
''' Seeds STOCK_WAREHOUSE with a single active warehouse, number 1 named Main, through one UPDATE OR
''' INSERT run by the ddSync's RunSQL. branchno and packing_warehouseno are Integer? and are sent as
''' Nothing, so the row names no branch and no packing warehouse.
''' </summary>
Friend Class NewDatabaseData_STOCK_WAREHOUSE_ZA

    Private Class Row
        Property warehouseno As Integer
        Property name As String
        Property address As String
        Property branchno As Integer?
        Property is_active As Boolean
        Property packing_warehouseno As Integer?
    End Class

    Public Shared Sub Import(bdx As ddSync)
        Dim sql As String = "UPDATE OR INSERT INTO STOCK_WAREHOUSE ( warehouseno,name,address,branchno,is_active,packing_warehouseno ) VALUES ( @warehouseno,@name,@address,@branchno,@is_active,@packing_warehouseno )"
        Dim r = New Row()

        r.warehouseno = 1
        r.name = "Main"
        r.address = Nothing
        r.branchno = Nothing
        r.is_active = True
        r.packing_warehouseno = Nothing
        bdx.RunSQL(sql, r)
    End Sub
End Class
