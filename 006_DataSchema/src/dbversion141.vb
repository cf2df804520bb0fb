''' <summary>
''' UpBeforeSync drops scandoc from c_importantnumbers, with On Error Resume Next skipping any
''' error.
''' </summary>
Public Class dbversion141
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next
        _sync.ExecuteSQL("ALTER TABLE c_importantnumbers DROP scandoc")
    End Sub

End Class
