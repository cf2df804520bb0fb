Imports melredor.Common

Namespace Stock
Public Class Stock_Feature_Value
    Inherits DD.Stock.Stock_Feature_Value
    Implements IDetailObject(Of Stock_Feature)
    Public Sub setParent(ob As Stock_Feature) Implements IDetailObject(Of Stock_Feature).setParent
        setFeature(ob)
    End Sub

    ''' <summary>
    ''' Deletes values that no link uses, across all features. Link rows with a null valueno
    ''' are ignored.
    ''' </summary>
    Public Shared Sub RemovedUnusedValues(ddx As MelreDorContext)
        ddx.runSQL("delete from Stock_Feature_Value where valueno not in (select valueno from STOCK_FEATURE_LINK where valueno is not null)")
    End Sub
End Class

Public Class propStock_Feature_Value
    Inherits MelreDorDetailBindingList(Of Stock_Feature, Stock_Feature_Value)

    Sub New(ByVal feat As Stock_Feature)
        MyBase.New("featureno", feat, Nothing)
    End Sub
End Class
End Namespace
