' Recalculates loyalty points and then the card type for every customer that has a card type. All
' customers are saved between one BeginSave and EndSave. For each customer, points are updated
' before the threshold step runs.
Namespace Customer
Public Class LoyaltycardMaintenance : Inherits MaintenanceBase
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Loyaltycard"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        ReportProgress(0, "Recalculating Loyalty Points")

        'Recalculate points and cards for all customers
        Dim q = ddx.NewQuery(Of Dbmaster)()
        q.AddWhere("loyaltycard_typeno", "is not", Nothing)
        q.Run()

        ddx.BeginSave(False, False, Nothing, Nothing)
        For Each cust In q.List
            cust.UpdateLoyaltyPoints(ddx)
            cust.UpdateLoyaltyCardByThreshold(ddx)
            ddx.Save(cust)
        Next
        ddx.EndSave(False)
    End Sub


End Class
End Namespace
