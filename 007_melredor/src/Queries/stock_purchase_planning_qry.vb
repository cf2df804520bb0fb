' Wraps MelreDorQuery for stock_purchase_planning, with a shared helper that runs a fresh query
' without setting any criteria and returns its list.
Namespace Queries
Public Class stock_purchase_planning_qry
    Inherits MelreDorQuery(Of stock_purchase_planning)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Set in the constructor, so every instance, including the one All builds, has
        ' _readonly_fast_mode on.
        _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_purchase_planning)
        Dim q As New stock_purchase_planning_qry(ddx)
        q.Run()
        ' Read only after Run, so the list holds that run's result.
        Return q.List
    End Function


End Class
End Namespace
