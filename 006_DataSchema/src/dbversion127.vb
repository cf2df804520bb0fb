''' <summary>
''' UpBeforeSync drops auditno from inv_recur_invoice; On Error Resume Next swallows any failure,
''' such as a missing column.
''' </summary>
Public Class dbversion127
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next
        _sync.ExecuteSQL("ALTER TABLE inv_recur_invoice DROP auditno")
    End Sub

End Class
