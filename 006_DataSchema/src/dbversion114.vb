''' <summary>
''' UpBeforeSync first drops the CASECODE1NO, CASECODE2NO and CASECODE3NO columns from WE_CHILD,
''' then drops each WE_CASECODE table followed by its generator. On Error Resume Next lets each
''' statement fail silently while the next still runs.
''' </summary>
Public Class dbversion114
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next

        _sync.ExecuteSQL("ALTER TABLE WE_CHILD DROP CASECODE1NO")
        _sync.ExecuteSQL("ALTER TABLE WE_CHILD DROP CASECODE2NO")
        _sync.ExecuteSQL("ALTER TABLE WE_CHILD DROP CASECODE3NO")

        _sync.ExecuteSQL("DROP TABLE WE_CASECODE1")
        _sync.ExecuteSQL("DROP GENERATOR WE_CASECODE1_GEN")
        _sync.ExecuteSQL("DROP TABLE WE_CASECODE2")
        _sync.ExecuteSQL("DROP GENERATOR WE_CASECODE2_GEN")
        _sync.ExecuteSQL("DROP TABLE WE_CASECODE3")
        _sync.ExecuteSQL("DROP GENERATOR WE_CASECODE3_GEN")


    End Sub

End Class
