''' <summary>
''' Commits the open transaction, then sets FIXED to 1 on the c_vattable row whose VATNO is 16;
''' errors are ignored.
''' </summary>
Public Class dbversion226
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        Try
            _sync.CommitTransaction()
            _sync.__ExecuteSQLNoTransaction("UPDATE c_vattable SET FIXED =  1 WHERE VATNO = 16")
           Catch ex As Exception

        End Try
    End Sub

End Class
