' Manages named stock features, each with a child list of values. forName finds a feature by
' case-insensitive name and creates and saves a new one when none exists. RemovedUnused deletes
' features that STOCK_FEATURE_LINK does not reference.
Namespace Stock
Public Class Stock_Feature
    Inherits DD.Stock.Stock_Feature

    Public WithEvents Values As New propStock_Feature_Value(Me)

    Public Shared Sub RemovedUnused(ddx As MelreDorContext)
        ddx.runSQL("delete from STOCK_FEATURE where STOCKFEATURENO not in (select STOCKFEATURENO from STOCK_FEATURE_LINK)")
    End Sub
    Public Sub Init()
        Values.NewMaster()
    End Sub
    Public Shared Function forName(ddx As MelreDorContext, name As String) As Stock_Feature
        Dim query As New MelreDorQuery(Of Stock_Feature)(ddx)
        query.addWhereStringInsensitive("name", name)
        query.Run()
        If query.List.Count = 0 Then
            Dim np As New Stock_Feature()
            np.Init()
            np.name = name
            ddx.Save(np)
            Return np
        End If
        ' When several features match the name, the first one returned by the query is used.
        Return query.List(0)
    End Function
End Class
End Namespace
