''' <summary>
''' After sync, sets label_print_price to 1 on every stmaster row.
''' </summary>
Public Class dbversion346
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        _sync.ExecuteSQL("UPDATE stmaster SET label_print_price=1")
    End Sub

End Class
