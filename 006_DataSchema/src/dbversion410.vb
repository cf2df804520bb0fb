Public Class dbversion410
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    ''' <summary>
    ''' Creates warehouse 1 and moves every stock detail and branch to it.
    ''' </summary>
    Public Overrides Sub Up()

        'Create firts warehouse
        _sync.ExecuteSQL("INSERT INTO stock_warehouse (warehouseno,name) VALUES (1,'Master Warehouse')")

        'Assin all stock to warehouse 1
        _sync.ExecuteSQL("UPDATE stdetail SET warehouseno = 1")

        'Assign all branches to warehouse 1 
        _sync.ExecuteSQL("UPDATE c_branches SET warehouseno = 1")

    End Sub

End Class
