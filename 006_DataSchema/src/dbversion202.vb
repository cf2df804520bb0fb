''' <summary>
''' After sync, empties GL_SUMMARY_PENDING and refills it with one row for each distinct gldate in
''' gldetail, ignoring errors.
''' </summary>
Public Class dbversion202
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        On Error Resume Next

        _sync.ExecuteSQL("DELETE FROM GL_SUMMARY_PENDING")
        _sync.ExecuteSQL("INSERT INTO GL_SUMMARY_PENDING (gldate) SELECT gldate from gldetail group by gldate")

    End Sub

End Class
