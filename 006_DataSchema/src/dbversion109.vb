''' <summary>
''' UpBeforeSync drops eleven tables, WELFAREMASTER and ten WE_ tables, and then the matching
''' generator named after each table with a _GEN suffix. On Error Resume Next makes a failing
''' statement, such as one for an object that is already gone, fall through to the next one. As a
''' result, one missing table or generator does not stop the rest, and no error is reported.
''' </summary>
Public Class dbversion109
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next

        _sync.ExecuteSQL("DROP TABLE WELFAREMASTER")
        _sync.ExecuteSQL("DROP TABLE WE_IMAGE")
        _sync.ExecuteSQL("DROP TABLE WE_CONVERSATIONS")
        _sync.ExecuteSQL("DROP TABLE WE_MASTER")
        _sync.ExecuteSQL("DROP TABLE WE_SCHOOLS")
        _sync.ExecuteSQL("DROP TABLE WE_ABUSE")
        _sync.ExecuteSQL("DROP TABLE WE_BRANCH")
        _sync.ExecuteSQL("DROP TABLE WE_ORGANASATION")
        _sync.ExecuteSQL("DROP TABLE WE_REFER")
        _sync.ExecuteSQL("DROP TABLE WE_REFERTO")
        _sync.ExecuteSQL("DROP TABLE WE_STATUS")
        _sync.ExecuteSQL("DROP GENERATOR WELFAREMASTER_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_IMAGE_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_CONVERSATIONS_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_MASTER_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_SCHOOLS_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_ABUSE_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_BRANCH_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_ORGANASATION_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_REFER_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_REFERTO_GEN")
        _sync.ExecuteSQL("DROP GENERATOR WE_STATUS_GEN")


    End Sub
End Class
