''' <summary>
''' Exposes the STOCK_WAREHOUSE row count by passing its count query to the context's Cacher under
''' the key WarehouseCount.
''' </summary>
Public Class DDXInfo
    Private _ddx As MelreDorContext
    Public Sub New(ddx As MelreDorContext)
        _ddx = ddx
    End Sub

    Public ReadOnly Property WarehouseCount As Integer
        Get
            Return _ddx.Cacher(Function() _ddx.getSQLvalueInt("select count(*) from STOCK_WAREHOUSE"), "WarehouseCount")
        End Get
    End Property
End Class
