''' <summary>
''' Carries inv_invoice memo values through memo_temp. UpBeforeSync copies memo into memo_temp and
''' drops memo. Up copies non-null temp values back and drops memo_temp.
''' </summary>
Public Class dbversion200
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next
        _sync.ExecuteSQL("ALTER TABLE inv_invoice ADD memo_temp varchar(255)")
        Err.Clear()
        _sync.ExecuteSQL("UPDATE inv_invoice SET memo_temp = memo")
        ' Exits before the drop if the copy failed, so memo values are never dropped without a
        ' copy.
        If Err.Number <> 0 Then Exit Sub
        _sync.ExecuteSQL(" ALTER TABLE inv_invoice DROP memo")
    End Sub

    Public Overrides Sub Up()
        On Error Resume Next
        _sync.ExecuteSQL("UPDATE inv_invoice SET memo = memo_temp WHERE memo_temp IS NOT NULL")
        _sync.ExecuteSQL("ALTER TABLE inv_invoice DROP memo_temp")

    End Sub
End Class
