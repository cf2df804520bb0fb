''' <summary>
''' Seeds DBMARKETINGTYPE1 with four marketing types, numbered 1 to 4. Each one is passed to the
''' ddSync's RunSQL as a Row that matches the @ parameters of one UPDATE OR INSERT statement.
''' parentno is an Integer?, so these entries send a null parentno rather than 0.
''' </summary>
Friend Class NewDatabaseData_DBMARKETINGTYPE1_ZA

    Private Class Row
        Property mtype1no As Integer
        Property description As String
        Property nota As String
        Property parentno As Integer?
    End Class

    Public Shared Sub Import(bdx As ddSync)
        Dim sql As String = "UPDATE OR INSERT INTO DBMARKETINGTYPE1 ( mtype1no,description,nota,parentno ) VALUES ( @mtype1no,@description,@nota,@parentno )"
        Dim r = New Row()

        r.mtype1no = 1
        r.description = "Price approach"
        r.nota = Nothing
        r.parentno = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.mtype1no = 2
        r.description = "Loyalty club"
        r.nota = Nothing
        r.parentno = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.mtype1no = 3
        r.description = "Personal Visits"
        r.nota = Nothing
        r.parentno = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.mtype1no = 4
        r.description = "Email"
        r.nota = Nothing
        r.parentno = Nothing
        bdx.RunSQL(sql, r)
    End Sub
End Class
