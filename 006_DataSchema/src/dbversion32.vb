''' <summary>
''' Up drops the companyno column from gldetail, and errors are not suppressed.
''' </summary>
Public Class dbversion32
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)

    End Sub
    Public Overrides Sub Up()
        Me._sync.ExecuteSQL("ALTER TABLE gldetail DROP companyno")
    End Sub
End Class
