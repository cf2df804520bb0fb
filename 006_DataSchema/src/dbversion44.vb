''' <summary>
''' Up drops reorderqty from stmaster, without any On Error Resume Next.
''' </summary>
Public Class dbversion44
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)

    End Sub
    Public Overrides Sub Up()
        Me._sync.ExecuteSQL("ALTER TABLE stmaster DROP reorderqty")
    End Sub
End Class
