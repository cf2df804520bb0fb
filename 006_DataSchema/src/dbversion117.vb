''' <summary>
''' UpBeforeSync drops Cityno from we_School and ignores any error through On Error Resume Next.
''' </summary>
Public Class dbversion117
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next

        _sync.ExecuteSQL("ALTER TABLE we_School DROP Cityno")

    End Sub

End Class
