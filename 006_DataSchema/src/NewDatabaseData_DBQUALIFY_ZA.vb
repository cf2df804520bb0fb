''' <summary>
''' Seeds DBQUALIFY with four qualification rows, each built as a Row and passed to ddSync.RunSQL
''' with one shared upsert statement.
''' </summary>
Friend Class NewDatabaseData_DBQUALIFY_ZA

    Private Class Row
        Property qualifyno As Integer
        Property description As String
        Property getal As Integer?
        Property points As Integer?
    End Class

    ''' <summary>
    ''' Keys 1, 3, 5 and 6 are seeded; 2 and 4 stay free.
    ''' </summary>
    Public Shared Sub Import(bdx As ddSync)
        ' UPDATE OR INSERT updates a row that already matches instead of always inserting, so
        ' Import can run over seeded data. The nullable getal and points let a row store NULL.
        Dim sql As String = "UPDATE OR INSERT INTO DBQUALIFY ( qualifyno,description,getal,points ) VALUES ( @qualifyno,@description,@getal,@points )"
        Dim r = New Row()

        r.qualifyno = 1
        r.description = "Number computers"
        r.getal = 0
        r.points = 0
        bdx.RunSQL(sql, r)
        ' A new Row is made before each key, so no value from the previous row carries over.
        r = New Row()
        r.qualifyno = 3
        r.description = "Number workers"
        ' Row 3 leaves getal and points empty where the other rows store 0.
        r.getal = Nothing
        r.points = Nothing
        bdx.RunSQL(sql, r)
        r = New Row()
        r.qualifyno = 5
        r.description = "Vrae wat ja/nee antwoorde het"
        r.getal = 0
        r.points = 0
        bdx.RunSQL(sql, r)
        r = New Row()
        r.qualifyno = 6
        r.description = "vrae wat getalle antw het"
        r.getal = 0
        r.points = 0
        bdx.RunSQL(sql, r)
    End Sub
End Class
