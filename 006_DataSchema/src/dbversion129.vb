''' <summary>
''' UpBeforeSync drops INVOICEDATE and TRANSACTIONDATE from inv_recur_invoice. With On Error Resume
''' Next, a failure on the first drop still lets the second run.
''' </summary>
Public Class dbversion129
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        On Error Resume Next
        _sync.ExecuteSQL("ALTER TABLE inv_recur_invoice DROP INVOICEDATE")
        _sync.ExecuteSQL("ALTER TABLE inv_recur_invoice DROP TRANSACTIONDATE")
    End Sub

End Class
