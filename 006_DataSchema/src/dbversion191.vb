''' <summary>
''' Before sync, drops the gldate column from gl_summary_day and ignores any error the statement
''' raises.
''' </summary>
Public Class dbversion191
    Inherits dbversion


    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next
        _sync.ExecuteSQL("ALTER TABLE gl_summary_day DROP gldate")
    End Sub

End Class
