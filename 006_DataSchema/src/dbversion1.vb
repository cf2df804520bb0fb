''' <summary>
''' Its Up step drops the SECURITYGROUP column from EMPLOYEES through the inherited ddSync.
''' </summary>
Public Class dbversion1
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)

    End Sub
    Public Overrides Sub Up()
        _sync.ExecuteSQL("ALTER TABLE EMPLOYEES DROP SECURITYGROUP")
    End Sub
End Class
