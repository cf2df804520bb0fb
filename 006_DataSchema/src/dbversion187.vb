''' <summary>
''' Carries the jobcard note1 and note2 values through temporary columns in two steps. UpBeforeSync
''' adds note1_temp and note2_temp, copies the notes into them and drops the originals. Up copies
''' back the rows with a temporary value and drops the temporary columns.
''' </summary>
Public Class dbversion187
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next

        _sync.ExecuteSQL("ALTER TABLE jobcard ADD note1_temp varchar(255)")
        _sync.ExecuteSQL("ALTER TABLE jobcard ADD note2_temp varchar(255)")
        ' Clears any error from the ADD statements, so only a failed copy can stop the drops.
        ' Without that exit, the notes would be dropped with no copy kept.
        Err.Clear()
        _sync.ExecuteSQL("UPDATE jobcard SET note1_temp = note1,note2_temp = note2")
        If Err.Number <> 0 Then Exit Sub
        _sync.ExecuteSQL("ALTER TABLE jobcard DROP note1")
        _sync.ExecuteSQL("ALTER TABLE jobcard DROP note2")
    End Sub

    Public Overrides Sub Up()
        On Error Resume Next
        _sync.ExecuteSQL("UPDATE jobcard SET note1 = note1_temp,note2= note2_temp WHERE note1_temp IS NOT NULL OR note2_temp IS NOT NULL")
        _sync.ExecuteSQL("ALTER TABLE jobcard DROP note1_temp")
        _sync.ExecuteSQL("ALTER TABLE jobcard DROP note2_temp")
    End Sub
End Class
