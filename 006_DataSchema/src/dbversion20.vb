''' <summary>
''' Up runs 500 separate UPDATE OR INSERT statements into core_intrange, one for each number from 1
''' to 500.
''' </summary>
Public Class dbversion20
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)

    End Sub
    Public Overrides Sub Up()
        For i = 1 To 500
            Me._sync.ExecuteSQL(String.Format("UPDATE OR INSERT INTO core_intrange (number) VALUES ({0})", i))
        Next
    End Sub
End Class
