''' <summary>
''' Seeds the 13 supplier reconciliation categories keyed 1 to 13, as melredor's
''' Crrecondescriptions numbers them (crdetail.crrekonno defaults to 1, Unreconciled). Only 13
''' adds to the statement balance; the others subtract or have no effect.
''' </summary>
Friend Class NewDatabaseData_CRRECONDESCRIPTIONS_ZA

    Private Class Row
        Property crrekonno As Integer
        Property recondesc As String
        Property is_plus As Boolean
    End Class

    Public Shared Sub Import(bdx As ddSync)
        Dim sql As String = "UPDATE OR INSERT INTO CRRECONDESCRIPTIONS ( crrekonno,recondesc,is_plus ) VALUES ( @crrekonno,@recondesc,@is_plus )"
        Dim r = New Row()

        r.crrekonno = 1
        r.recondesc = "Unreconciled"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 2
        r.recondesc = "Less payments not credited on statement"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 3
        r.recondesc = "Less outstanding invoices"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 4
        r.recondesc = "Less goods returned"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 5
        r.recondesc = "Less goods not received"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 6
        r.recondesc = "Minus invoices not due now"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 7
        r.recondesc = "Minus credit given by supplier not on our statement"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 8
        r.recondesc = "Do not pay RTS"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 9
        r.recondesc = "Reconciled"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 10
        r.recondesc = "Pay RTS"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 11
        r.recondesc = "Less discount not on statement"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 12
        r.recondesc = "Less interest"
        r.is_plus = False
        bdx.RunSQL(sql, r)
        r = New Row()
        r.crrekonno = 13
        r.recondesc = "Plus credit note not due now"
        r.is_plus = True
        bdx.RunSQL(sql, r)
    End Sub
End Class
