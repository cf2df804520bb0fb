''' <summary>
''' Seeds EMP_DAYTYPE with eight fixed day types, numbered 1 to 8. For each one, Import fills a new
''' Row whose property names match the @ parameters of one shared UPDATE OR INSERT statement, then
''' hands both to the ddSync's RunSQL. UPDATE OR INSERT rewrites a row whose key already matches
''' instead of adding another, so running Import again refreshes these entries in place. nota is
''' left Nothing for every entry.
''' </summary>
Friend Class CommonDatabaseData_EMP_DAYTYPE_ZA

    Private Class Row
        Property daytypeno As Integer
        Property daytypedescription As String
        Property nota As String
    End Class

    Public Shared Sub Import(bdx As ddSync)
        Dim sql As String = "UPDATE OR INSERT INTO EMP_DAYTYPE ( daytypeno,daytypedescription,nota ) VALUES ( @daytypeno,@daytypedescription,@nota )"
        Dim r = New Row()

        r.daytypeno = 1
        r.daytypedescription = "Normal Workday"
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.daytypeno = 2
        r.daytypedescription = "Public Holiday"
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.daytypeno = 3
        r.daytypedescription = "Saturday"
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.daytypeno = 4
        r.daytypedescription = "Sunday"
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.daytypeno = 5
        r.daytypedescription = "Leave"
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.daytypeno = 6
        r.daytypedescription = "Unpaid Leave"
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.daytypeno = 7
        r.daytypedescription = "Sick Leave"
        r.nota = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.daytypeno = 8
        r.daytypedescription = "Overtime Leave"
        r.nota = Nothing
        bdx.RunSQL(sql, r)
    End Sub
End Class
