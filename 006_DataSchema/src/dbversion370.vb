''' <summary>
''' After sync, sets last_purchase_cost from avecopr on all stock items, and switches FIFO or LIFO
''' valuation to 'AVG ' with its trailing space.
''' </summary>
Public Class dbversion370
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        _sync.ExecuteSQL("UPDATE stmaster SET last_purchase_cost = avecopr")

        'Change back to AVG
        _sync.ExecuteSQL("UPDATE stmaster SET valuationmethod = 'AVG ' WHERE valuationmethod = 'FIFO' OR valuationmethod = 'LIFO'")

    End Sub

End Class
