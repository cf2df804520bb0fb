''' <summary>
''' Up creates the C_AUDITNO generator, and no error handling surrounds it.
''' </summary>
Public Class dbversion2
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)

    End Sub
    Public Overrides Sub Up()
        _sync.ExecuteSQL("CREATE GENERATOR C_AUDITNO;")
    End Sub
End Class
