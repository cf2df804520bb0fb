' Stock-specific supplier discount that, when attached as a detail of a supplier, links itself by
' setting that supplier.
Imports melredor.Stock

Namespace Supplier
    ''' <summary>
    ''' holds stock specific supplier discounts
    ''' </summary>
    Public Class Cr_Discount
        Inherits melredor.DD.Supplier.Cr_Discount
        Implements IDetailObject(Of Crmaster)
        Public Sub setParent(ob As Crmaster) Implements IDetailObject(Of Crmaster).setParent
            setSupplier(ob)
        End Sub

    End Class

End Namespace
