' Links stock attributes to an Stmaster: setParent attaches a link through setStock, and
' propStock_Attribute_Link is the detail list of links keyed by stockno.
Namespace Stock
Public Class Stock_Attribute_Link
    Inherits melredor.DD.Stock.Stock_Attribute_Link
    Implements IDetailObject(Of Stmaster)
    Public Sub setParent(ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
        setStock(ob)
    End Sub
End Class


Public Class propStock_Attribute_Link
    Inherits MelreDorDetailBindingList(Of Stmaster, Stock_Attribute_Link)
    Public Sub New(stm As Stmaster)
        MyBase.New("stockno", stm, Nothing)
    End Sub
End Class
End Namespace
