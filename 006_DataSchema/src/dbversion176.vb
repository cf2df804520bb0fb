''' <summary>
''' Drops the useredit and dateedit columns from dbmaster before sync; errors are ignored, so one
''' failing drop does not stop the other.
''' </summary>
Public Class dbversion176
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next
        _sync.ExecuteSQL("ALTER TABLE dbmaster DROP useredit")
        _sync.ExecuteSQL("ALTER TABLE dbmaster DROP dateedit")
    End Sub

End Class
