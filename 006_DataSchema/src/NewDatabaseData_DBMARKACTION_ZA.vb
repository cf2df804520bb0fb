''' <summary>
''' Seeds the DBMARKACTION table with three follow-up actions in key order 1, 2, 3. Each action is
''' filled into a Row and passed with one shared upsert statement to ddSync.RunSQL.
''' </summary>
Friend Class NewDatabaseData_DBMARKACTION_ZA

    Private Class Row
        Property actionno As Integer
        Property actiontypeno As Integer?
        Property description As String
        Property folowupdays As Integer?
        Property groupdifno As Integer?
        Property nextactionno As Integer?
    End Class

    Public Shared Sub Import(bdx As ddSync)
        ' Each @ parameter name matches a Row property name one for one, and folowupdays is spelt
        ' the same way in the column and the property.
        Dim sql As String = "UPDATE OR INSERT INTO DBMARKACTION ( actionno,actiontypeno,description,folowupdays,groupdifno,nextactionno ) VALUES ( @actionno,@actiontypeno,@description,@folowupdays,@groupdifno,@nextactionno )"
        Dim r = New Row()

        r.actionno = 1
        ' Actions 1 and 2 share actiontypeno 0 and groupdifno 1; action 3 uses 1 and 2.
        r.actiontypeno = 0
        r.description = "email1"
        r.folowupdays = 3
        r.groupdifno = 1
        ' nextactionno names another actionno: 1 leads to 2 and 2 back to 1, a loop that action 3
        ' also enters.
        r.nextactionno = 2
        bdx.RunSQL(sql, r)
        r = New Row()
        r.actionno = 2
        r.actiontypeno = 0
        r.description = "fax"
        r.folowupdays = 2
        r.groupdifno = 1
        r.nextactionno = 1
        bdx.RunSQL(sql, r)
        r = New Row()
        ' Action 3 is the only row with actiontypeno 1 and a folowupdays below 2.
        r.actionno = 3
        r.actiontypeno = 1
        r.description = "brief"
        r.folowupdays = 1
        r.groupdifno = 2
        r.nextactionno = 2
        bdx.RunSQL(sql, r)
    End Sub
End Class
